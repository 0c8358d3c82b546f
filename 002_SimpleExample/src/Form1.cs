/*
 * Loads a shapefile through the nvsDemoVBShapefile Shapefile object, shows its attribute records
 * in a grid, and can write the loaded shapefile to a new path. The read button handler creates a
 * fresh Shapefile, reads the chosen file, builds one ListView column per table descriptor, then
 * fills one row per shape object by looking up each field by its column name. The shp field is the
 * only state shared between the two handlers. The save button starts disabled and is enabled only
 * after a read, so saving needs a prior load. The Code tab only displays a literal listing of code
 * in a text box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using nvsDemoVBShapefile;
using VBA;

namespace Simple_Example
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
	    /// <summary>
	    /// Null until the first read; each read replaces it with a new instance, and the save
	    /// handler writes whatever instance it currently holds.
	    /// </summary>
	    private nvsDemoVBShapefile.Shapefile shp;
	    private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.TabPage tabPage2;
		internal System.Windows.Forms.Button cmdSaveShapefile;
		internal System.Windows.Forms.Button cmdReadShapefile;
	    private System.Windows.Forms.OpenFileDialog openFileDialog1;
	    private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.ListView ListView1;
		private System.Windows.Forms.TextBox textBox1;


		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>

	    protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// InitializeComponent never assigns components, so with the code shown this branch
				// does not run.
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{ 
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.ListView1 = new System.Windows.Forms.ListView();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.cmdSaveShapefile = new System.Windows.Forms.Button();
			this.cmdReadShapefile = new System.Windows.Forms.Button();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.tabControl1.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.tabPage2.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Controls.Add(this.tabPage2);
			this.tabControl1.Location = new System.Drawing.Point(8, 8);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(656, 368);
			this.tabControl1.TabIndex = 0;
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.ListView1);
			this.tabPage1.Location = new System.Drawing.Point(4, 22);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Size = new System.Drawing.Size(648, 342);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "Shapefile Records";
			// 
			// ListView1
			// 
			this.ListView1.AllowColumnReorder = true;
			this.ListView1.FullRowSelect = true;
			this.ListView1.GridLines = true;
			this.ListView1.Location = new System.Drawing.Point(8, 8);
			this.ListView1.Name = "ListView1";
			this.ListView1.Size = new System.Drawing.Size(632, 328);
			this.ListView1.TabIndex = 0;
			this.ListView1.View = System.Windows.Forms.View.Details;
			// 
			// tabPage2
			// 
			this.tabPage2.Controls.Add(this.textBox1);
			this.tabPage2.Location = new System.Drawing.Point(4, 22);
			this.tabPage2.Name = "tabPage2";
			this.tabPage2.Size = new System.Drawing.Size(648, 342);
			this.tabPage2.TabIndex = 1;
			this.tabPage2.Text = "Code";
			// 
			// textBox1
			// 
			this.textBox1.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.textBox1.Location = new System.Drawing.Point(8, 8);
			this.textBox1.Multiline = true;
			this.textBox1.Name = "textBox1";
			this.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textBox1.Size = new System.Drawing.Size(632, 328);
			this.textBox1.TabIndex = 0;
			this.textBox1.Text = @"//other 'using' statements for system variables
using nvsVBShapefile;

namespace Simple_Example
{
  public class Form1 : System.Windows.Forms.Form
  {
    private Shapefile shp;

    //C# stuff
    // ...
    //

    private void cmdReadShapefile_Click(object sender, System.EventArgs e)
    {
      openFileDialog1.Filter = ""*.shp|*.shp"";
      openFileDialog1.FilterIndex = 0;

      //If the user selected a shapefile and did not cancel the open file dialog 
      if (DialogResult.Cancel != openFileDialog1.ShowDialog()) 
      {
        //Create a new shapefile.  With COM Objects in VB.NET you declare the 
        //object and instantiate it using the object class as shown below.
        shp = new ShapefileClass();

        //Get the filename from the open file dialog and read
        string f = openFileDialog1.FileName;

        //C# requires us to create variables that we can ref to send the COM functions
        string basePath = f.Substring(0, f.LastIndexOf(""\\""));
        string filename = f.Substring(f.LastIndexOf(""\\"") + 1);
        //Read the shapefile into memory
        shp.readShapefile(ref basePath, ref filename);
        
        //Create the table headers using the shapefile table description
        //Note that we use the for each method to iterate through all of 
        //the table descriptors
        TableDescriptor td;
        ListView1.Columns.Clear();
        //This would be the first part where C# differs from VB.NET:
        //Since C# does not support Property's you need to directy
        // call the accessor methods
        for (short i = 0; i < shp.get_TableDescription().DescriptorCount; i++)
        {
          td = shp.get_TableDescription().getTableDescriptorByIndex(ref i);
          if (td.get_fieldType() == FieldTypeConstants.nvsFieldTypeCharacter)
            ListView1.Columns.Add(td.get_name(), 50, HorizontalAlignment.Left);
          else if (td.get_fieldType() == FieldTypeConstants.nvsFieldTypeDate)
            ListView1.Columns.Add(td.get_name(), 50, HorizontalAlignment.Center);
          else if (td.get_fieldType() == FieldTypeConstants.nvsFieldTypeLogical)
            ListView1.Columns.Add(td.get_name(), 50, HorizontalAlignment.Right);
          else //if (td.fieldType == FieldTypeConstants.nvsFieldTypeNumber
            ListView1.Columns.Add(td.get_name(), 50, HorizontalAlignment.Right);
        }

        //Iterate through all the ShapeObjects and add the record values for 
        //each table descriptor using the column 
        ShapeObject shpObj;
        ListViewItem item;
        string col;
        ListView1.Items.Clear();
        for (short i = 1; i < shp.get_ShapeObjects().Count(); i++)
        {
          shpObj = shp.getShapeObject(ref i);
          item = new ListViewItem();
          col = ListView1.Columns[0].Text;
          item.SubItems[0].Text = shpObj.get_Record().getFieldByName(ref col).get_value().Trim();
          for (int j = 1; j < ListView1.Columns.Count; j++)
          {
            col = ListView1.Columns[j].Text;
            item.SubItems.Add(shpObj.get_Record().getFieldByName(ref col).get_value().Trim());
          }
          ListView1.Items.Add(item);
        }

        //Refresh our listview to reflect the changes we have made
        ListView1.Update();

        //Enable the save button
        if (shp != null)
          cmdSaveShapefile.Enabled = true;
      }
    }

    private void cmdSaveShapefile_Click(object sender, System.EventArgs e)
    {
      if (shp != null)
      {
        saveFileDialog1.Filter = ""*.shp|*.shp"";
        saveFileDialog1.FilterIndex = 0;

        //If the user selected a shapefile and did not cancel the open file dialog 
        if (saveFileDialog1.ShowDialog() != DialogResult.Cancel)
        {
          //Get the filename from the open file dialog
          string f = saveFileDialog1.FileName;

          //Write the shapefile to the desired location
          string basePath = f.Substring(0, f.LastIndexOf(""\\""));
          string filename = f.Substring(f.LastIndexOf(""\\"") + 1);
          if (shp.writeShapefile(ref basePath, ref filename))
            MessageBox.Show(""Shapefile save successfully."", ""SUCCESS"", MessageBoxButtons.OK, MessageBoxIcon.Information);
          else
            MessageBox.Show(""Eror while processing shapefile."", ""ERROR"", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }
      }
      else
      {
        cmdSaveShapefile.Enabled = false;
      }
    }
  }
}";
			this.textBox1.WordWrap = false;
			// 
			// cmdSaveShapefile
			// 
			this.cmdSaveShapefile.Enabled = false;
			this.cmdSaveShapefile.Location = new System.Drawing.Point(384, 384);
			this.cmdSaveShapefile.Name = "cmdSaveShapefile";
			this.cmdSaveShapefile.Size = new System.Drawing.Size(128, 32);
			this.cmdSaveShapefile.TabIndex = 7;
			this.cmdSaveShapefile.Text = "Save Shapefile";
			this.cmdSaveShapefile.Click += new System.EventHandler(this.cmdSaveShapefile_Click);
			// 
			// cmdReadShapefile
			// 
			this.cmdReadShapefile.Location = new System.Drawing.Point(160, 384);
			this.cmdReadShapefile.Name = "cmdReadShapefile";
			this.cmdReadShapefile.Size = new System.Drawing.Size(128, 32);
			this.cmdReadShapefile.TabIndex = 6;
			this.cmdReadShapefile.Text = "Read Shapefile";
			this.cmdReadShapefile.Click += new System.EventHandler(this.cmdReadShapefile_Click);
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(672, 421);
			this.Controls.Add(this.cmdSaveShapefile);
			this.Controls.Add(this.cmdReadShapefile);
			this.Controls.Add(this.tabControl1);
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(680, 448);
			this.MinimumSize = new System.Drawing.Size(680, 448);
			this.Name = "Form1";
			this.Text = "Simple C# Example";
			this.tabControl1.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.tabPage2.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Runs the message loop on this thread, which is marked STAThread so the file dialogs
			// and COM calls run in a single-threaded apartment.
			Application.Run(new Form1());
		}

	    private void cmdReadShapefile_Click(object sender, System.EventArgs e)
	    {
	      openFileDialog1.Filter = "*.shp|*.shp";
	      openFileDialog1.FilterIndex = 0;

	      //If the user selected a shapefile and did not cancel the open file dialog 
	      if (DialogResult.Cancel != openFileDialog1.ShowDialog()) 
	      {
	        //Create a new shapefile.  With COM Objects in VB.NET you declare the 
	        //object and instantiate it using the object class as shown below.
	        shp = new ShapefileClass();

	        //Get the filename from the open file dialog and read
	        string f = openFileDialog1.FileName;

	        //C# requires us to create variables that we can ref to send the COM functions
	        string basePath = f.Substring(0, f.LastIndexOf(System.IO.Path.DirectorySeparatorChar));
	        // Splits the full path at the last separator, e.g. C:\data\roads.shp gives basePath
	        // C:\data and filename roads.shp.
	        string filename = f.Substring(f.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1);
	        //Read the shapefile into memory
	        shp.readShapefile(ref basePath, ref filename);
	        
	        //Create the table headers using the shapefile table description
	        TableDescriptor td;
	        // Clearing first keeps a second read from appending columns after those of the
	        // previous file.
	        ListView1.Columns.Clear();
	        // Descriptors are indexed from 0; the index is a short passed by ref because that is
	        // the call's signature.
	        for (short i = 0; i < shp.TableDescription.DescriptorCount; i++)
	        {
	          td = shp.TableDescription.getTableDescriptorByIndex(ref i);
	          // Character fields align left, dates center, and logical and all other types align
	          // right, each 50 pixels wide.
	          if (td.fieldType == FieldTypeConstants.nvsFieldTypeCharacter)
	            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Left);
	          else if (td.fieldType == FieldTypeConstants.nvsFieldTypeDate)
	            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Center);
	          else if (td.fieldType == FieldTypeConstants.nvsFieldTypeLogical)
	            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Right);
	          else
	            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Right);
	        }

	        //Iterate through all the ShapeObjects and add the record values for 
	        //each table descriptor using the column 
	        ShapeObject shpObj;
	        ListViewItem item;
	        string col;
	        ListView1.Items.Clear();
	        // Shape objects are indexed from 1 through Count inclusive, so a Count of 3 visits 1,
	        // 2 and 3.
	        for (short i = 1; i <= shp.ShapeObjects.Count(); i++)
	        {
	          shpObj = shp.getShapeObject(ref i);
	          item = new ListViewItem();
	          // With no columns the row is still added, but it carries no text.
	          if (ListView1.Columns.Count > 0)
	          {
	            col = ListView1.Columns[0].Text;
	            // The first column fills the item's own text (SubItems[0]); later columns are
	            // appended in order so each value lines up under its header.
	            item.SubItems[0].Text = shpObj.Record.getFieldByName(ref col).value.Trim();
	          }
	          for (int j = 1; j < ListView1.Columns.Count; j++)
	          {
	            col = ListView1.Columns[j].Text;
	            // Column header text doubles as the field name, so the lookup depends on headers
	            // matching descriptor names.
	            item.SubItems.Add(shpObj.Record.getFieldByName(ref col).value.Trim());
	          }
	          ListView1.Items.Add(item);
	        }

	        //Refresh our listview to reflect the changes we have made
	        ListView1.Update();

	        //Enable the save button
	        if (shp != null)
	          cmdSaveShapefile.Enabled = true;
	      }
	    }

	    private void cmdSaveShapefile_Click(object sender, System.EventArgs e)
	    {
	      if (shp != null)
	      {
	        saveFileDialog1.Filter = "*.shp|*.shp";
	        saveFileDialog1.FilterIndex = 0;

	        //If the user selected a shapefile and did not cancel the save file dialog 
	        if (saveFileDialog1.ShowDialog() != DialogResult.Cancel)
	        {
	          //Get the filename from the save file dialog
	          string f = saveFileDialog1.FileName;

	          //Write the shapefile to the desired location
	          string basePath = f.Substring(0, f.LastIndexOf(System.IO.Path.DirectorySeparatorChar));
	          string filename = f.Substring(f.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1);
	          // The returned bool alone chooses between the success and error messages.
	          if (shp.writeShapefile(ref basePath, ref filename))
	            MessageBox.Show("Shapefile save successfully.", "SUCCESS", MessageBoxButtons.OK, MessageBoxIcon.Information);
	          else
	            MessageBox.Show("Eror while processing shapefile.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Hand);
	        }
	      }
	      else
	      {
	        // Reached only if the button was enabled while no shapefile is loaded; it disables the
	        // button again.
	        cmdSaveShapefile.Enabled = false;
	      }
	    }
	}
}
