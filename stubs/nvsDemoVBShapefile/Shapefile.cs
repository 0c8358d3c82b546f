// Stand-in for the outside shapefile library nvsDemoVBShapefile: keeps one shapefile in memory, read
// from and written to .shp/.shx/.dbf files through NetTopologySuite.IO.Esri.Shapefile.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using NetTopologySuite.Geometries;
using NetTopologySuite.IO.Esri.Dbf;
using NetTopologySuite.IO.Esri.Shapefiles.Writers;
using Esri = NetTopologySuite.IO.Esri;

namespace nvsDemoVBShapefile
{
	public enum FieldTypeConstants
	{
		nvsFieldTypeCharacter,
		nvsFieldTypeDate,
		nvsFieldTypeLogical,
		nvsFieldTypeNumber
	}

	public interface Shapefile
	{
		void readShapefile(ref string folder, ref string fileName);
		bool writeShapefile(ref string folder, ref string fileName);
		TableDescription TableDescription { get; }
		VBA.Collection ShapeObjects { get; }
		ShapeObject getShapeObject(ref short index);
	}

	public class ShapefileClass : Shapefile
	{
		private ShapefileWriterOptions layout;

		public TableDescription TableDescription { get; private set; }

		public VBA.Collection ShapeObjects { get; private set; }

		public void readShapefile(ref string folder, ref string fileName)
		{
			TableDescription = new TableDescription();
			ShapeObjects = new VBA.Collection();
			using (var reader = Esri.Shapefile.OpenRead(Path.Combine(folder, fileName)))
			{
				layout = new ShapefileWriterOptions(reader);
				foreach (var field in reader.Fields)
					TableDescription.TableDescriptors.Add(new TableDescriptor(field.Name, field.FieldType));
				while (reader.Read(out bool deleted))
				{
					if (!deleted)
						ShapeObjects.Add(new ShapeObject(reader.Geometry, new Record(reader.Fields.ToDictionary())));
				}
			}
		}

		/// <summary>Writes the shapes in memory to folder\fileName; False when the files can't be written.</summary>
		public bool writeShapefile(ref string folder, ref string fileName)
		{
			try
			{
				using (var writer = Esri.Shapefile.OpenWrite(Path.Combine(folder, fileName), layout))
				{
					foreach (ShapeObject shape in ShapeObjects)
					{
						writer.Geometry = shape.Geometry;
						writer.Fields.SetValues(shape.Record.Values);
						writer.Write();
					}
				}
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		/// <summary>The shape at a 1-based index.</summary>
		public ShapeObject getShapeObject(ref short index)
		{
			return (ShapeObject)ShapeObjects.Item(index);
		}
	}

	public class TableDescription
	{
		public VBA.Collection TableDescriptors { get; } = new VBA.Collection();

		public int DescriptorCount
		{
			get { return TableDescriptors.Count(); }
		}

		/// <summary>The field description at a 0-based index.</summary>
		public TableDescriptor getTableDescriptorByIndex(ref short index)
		{
			return (TableDescriptor)TableDescriptors.Item(index + 1);
		}
	}

	public class TableDescriptor
	{
		internal TableDescriptor(string name, DbfType type)
		{
			this.name = name;
			switch (type)
			{
				case DbfType.Character: fieldType = FieldTypeConstants.nvsFieldTypeCharacter; break;
				case DbfType.Date: fieldType = FieldTypeConstants.nvsFieldTypeDate; break;
				case DbfType.Logical: fieldType = FieldTypeConstants.nvsFieldTypeLogical; break;
				default: fieldType = FieldTypeConstants.nvsFieldTypeNumber; break;
			}
		}

		public string name { get; }

		public FieldTypeConstants fieldType { get; }
	}

	public class ShapeObject
	{
		internal ShapeObject(Geometry geometry, Record record)
		{
			Geometry = geometry;
			Record = record;
		}

		internal Geometry Geometry { get; }

		public Record Record { get; }
	}

	public class Record
	{
		internal Record(IReadOnlyDictionary<string, object> values)
		{
			Values = values;
		}

		internal IReadOnlyDictionary<string, object> Values { get; }

		public RecordField getFieldByName(ref string name)
		{
			return new RecordField(Values[name]);
		}
	}

	/// <summary>One field of a record; value is its text as the .dbf file holds it.</summary>
	public class RecordField
	{
		internal RecordField(object value)
		{
			if (value is DateTime date)
				this.value = date.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
			else if (value is bool logical)
				this.value = logical ? "T" : "F";
			else
				this.value = Convert.ToString(value, CultureInfo.InvariantCulture);
		}

		public string value { get; }
	}
}
