/*
 * Drives Form1 through its buttons as a user would and checks what the form shows afterwards. Each
 * test gets a freshly shown form and a work folder refilled from testdata. Click presses a button
 * and answers each modal dialog from a timer, returning the dialogs' captions in the order they
 * opened. Rows flattens every list item into "cell|cell|…" text, so a whole table can be compared
 * with Towns. The save tests read towns.shp first, then save and compare.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Simple_Example;

namespace Simple_Example.Tests
{
	/// <summary>
	/// Windows Forms and its common dialogs need a single-threaded apartment, so the fixture runs
	/// on an STA thread.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class Form1Tests
	{
		private Form1 form;
		private string folder;

		[SetUp]
		public void Open()
		{
			// One folder that stays: the file dialog reopens in the folder it last showed and fails where that is gone.
			folder = Path.Combine(TestContext.CurrentContext.TestDirectory, "work");
			// The folder is deleted and recreated so that each test sees only testdata's files,
			// with nothing left over from an earlier test, such as copy.shp or the copy.dbf
			// directory.
			if (Directory.Exists(folder)) Directory.Delete(folder, true);
			Directory.CreateDirectory(folder);
			foreach (var file in Directory.GetFiles(Path.Combine(TestContext.CurrentContext.TestDirectory, "testdata")))
				File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
			form = new Form1();
			form.Show();
		}

		[TearDown]
		public void Close()
		{
			form.Dispose();
		}

		private T Find<T>(string name) where T : Control
		{
			// Single throws when no control or more than one control has this name, so a renamed
			// control fails the test at this lookup.
			return (T)form.Controls.Find(name, true).Single();
		}

		private static Button ButtonOf(Control parent, string text)
		{
			foreach (Control child in parent.Controls)
			{
				// The search is depth-first in Controls order and returns the first Button whose
				// text matches exactly, or null when none does.
				var found = child as Button != null && child.Text == text ? (Button)child : ButtonOf(child, text);
				if (found != null) return found;
			}
			return null;
		}

		/// <summary>Clicks a button of the form and answers each dialog that opens in turn, as a user would:
		/// "text>Button" types text into the focused box and clicks the button. Returns the dialogs' captions.</summary>
		private List<string> Click(string button, params string[] answers)
		{
			var captions = new List<string>();
			var pending = new Queue<string>(answers);
			var answered = new HashSet<Form>();
			// A Windows Forms timer ticks on the UI thread, and that thread keeps pumping messages
			// inside the dialog's modal loop, so the handler can answer while PerformClick below
			// is still blocked.
			var timer = new Timer { Interval = 100 };
			timer.Tick += (sender, e) =>
			{
				var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f != form && f.Modal);
				if (dialog == null || !answered.Add(dialog)) return; // once: the click may not have closed it by the next tick
				captions.Add(dialog.Text);
				// For example, "…\towns.shp>Open" splits into the path and "Open", while ">Cancel"
				// gives an empty text, so nothing is typed. Once the answers run out, a dialog
				// gets Cancel.
				var answer = pending.Count > 0 ? pending.Dequeue().Split('>') : new[] { "", "Cancel" };
				// ActiveControl is the focused box, such as the file name box of a file dialog.
				if (answer[0] != "") dialog.ActiveControl.Text = answer[0];
				// BeginInvoke posts the click, so the tick handler returns before the dialog
				// starts closing.
				dialog.BeginInvoke((MethodInvoker)ButtonOf(dialog, answer[1]).PerformClick);
			};
			timer.Start();
			// This call returns only after every modal dialog that the click opens has been
			// closed.
			Find<Button>(button).PerformClick();
			// Disposing the timer stops it, so it cannot answer dialogs opened by a later Click.
			timer.Dispose();
			return captions;
		}

		private string[] Rows()
		{
			return Find<ListView>("ListView1").Items.Cast<ListViewItem>()
				.Select(item => string.Join("|", item.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(cell => cell.Text))).ToArray();
		}

		/// <summary>
		/// Each row holds the name, the date as yyyyMMdd, the logical as T or F, and the number,
		/// which is how the form shows each field.
		/// </summary>
		private static readonly string[] Towns = { "town 1|20010102|T|100", "town 2|20020102|F|200", "town 3|20030102|T|300" };

		[Test]
		public void StartShowsBothTabsTheCodeAndADisabledSave()
		{
			var tabs = Find<TabControl>("tabControl1").TabPages.Cast<TabPage>().Select(page => page.Text);
			Assert.That(tabs, Is.EqualTo(new[] { "Shapefile Records", "Code" }));
			StringAssert.Contains("cmdReadShapefile_Click", Find<TextBox>("textBox1").Text);
			Assert.That(Find<Button>("cmdSaveShapefile").Enabled, Is.False);
		}

		[Test]
		public void ReadFillsAColumnPerFieldAndARowPerShape()
		{
			// Exactly one caption, "Open", means the read opened only the file dialog.
			Assert.That(Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") + ">Open"), Is.EqualTo(new[] { "Open" }));
			var columns = Find<ListView>("ListView1").Columns.Cast<ColumnHeader>().Select(column => column.Text);
			Assert.That(columns, Is.EqualTo(new[] { "NAME", "BORN", "OK", "SIZE" }));
			Assert.That(Rows(), Is.EqualTo(Towns));
			Assert.That(Find<Button>("cmdSaveShapefile").Enabled, Is.True);
		}

		[Test]
		public void CancelledReadChangesNothing()
		{
			Click("cmdReadShapefile", ">Cancel");
			Assert.That(Find<ListView>("ListView1").Columns.Count, Is.EqualTo(0));
			Assert.That(Find<Button>("cmdSaveShapefile").Enabled, Is.False);
		}

		[Test]
		public void SaveWritesTheShapefileUnderANewName()
		{
			Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") + ">Open");
			var copy = Path.Combine(folder, "copy.shp");
			// ">OK" closes the second dialog, which is captioned SUCCESS, after the Save As
			// dialog.
			Assert.That(Click("cmdSaveShapefile", copy + ">Save", ">OK"), Is.EqualTo(new[] { "Save As", "SUCCESS" }));
			// The list is cleared so that the rows checked below come only from reading copy.shp
			// back.
			Find<ListView>("ListView1").Items.Clear();
			Click("cmdReadShapefile", copy + ">Open");
			Assert.That(Rows(), Is.EqualTo(Towns));
		}

		[Test]
		public void SaveThatCannotWriteShowsTheErrorBox()
		{
			Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") + ">Open");
			// A directory named copy.dbf blocks the .dbf file from being created, so the save
			// fails and the ERROR box is expected.
			Directory.CreateDirectory(Path.Combine(folder, "copy.dbf"));
			var captions = Click("cmdSaveShapefile", Path.Combine(folder, "copy.shp") + ">Save", ">OK");
			Assert.That(captions, Is.EqualTo(new[] { "Save As", "ERROR" }));
		}

		[Test]
		public void SaveBeforeAnyReadDisablesTheButton()
		{
			var save = Find<Button>("cmdSaveShapefile");
			// The button starts disabled, so it is enabled by hand. With no answers, any dialog
			// would be cancelled but its caption recorded, so an empty result shows that none
			// opened.
			save.Enabled = true;
			Assert.That(Click("cmdSaveShapefile"), Is.Empty);
			Assert.That(save.Enabled, Is.False);
		}
	}
}
