// Stand-in for VBA.Collection of the outside shapefile library: a 1-based list of objects that can
// be counted and enumerated with For Each.
using System.Collections;
using System.Collections.Generic;

namespace VBA
{
	public class Collection : IEnumerable
	{
		private readonly List<object> items = new List<object>();

		public int Count()
		{
			return items.Count;
		}

		internal void Add(object item)
		{
			items.Add(item);
		}

		internal object Item(int index)
		{
			return items[index - 1];
		}

		public IEnumerator GetEnumerator()
		{
			return items.GetEnumerator();
		}
	}
}
