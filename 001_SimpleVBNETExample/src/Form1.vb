' Opens a shapefile the user picks, through the COM shapefile library, and keeps it in a shared
' field. It then builds one ListView column per attribute field and one row per shape. The save
' handler later writes that same in-memory object to a new path, so a read must happen before a
' save. Both handlers split the chosen path at its last directory separator into a folder and a
' file name.
Imports nvsDemoVBShapefile

Partial Public Class Form1

  ''' <summary>
  ''' Stays Nothing until the first read, and the save handler checks it before writing.
  ''' </summary>
  Private shp As Shapefile 'global variable for read/write of shapefiles

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

  Private Sub cmdReadShapefile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadShapefile.Click
    OpenFileDialog1.Filter = "*.shp|*.shp"
    OpenFileDialog1.FilterIndex = 0

    'If the user selected a shapefile and did not cancel the open file dialog 
    If DialogResult.Cancel <> OpenFileDialog1.ShowDialog() Then
      'Create a new shapefile.  With COM Objects in VB.NET you declare the 
      'object and instantiate it using the object class as shown below.
      shp = New ShapefileClass

      'Get the filename from the open file dialog and read
      Dim f As String
      ' For example, "/data/roads.shp" is split into folder "/data" and file "roads.shp" on the
      ' next call (on Windows, "C:\data\roads.shp" into "C:\data" and "roads.shp").
      f = OpenFileDialog1.FileName

  'Read the shapefile into memory
      shp.readShapefile(f.Substring(0, f.LastIndexOf(IO.Path.DirectorySeparatorChar)), f.Substring(f.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1))

      'Create the table headers using the shapefile table description
      'Note that we use the for each method to iterate through all of 
      'the table descriptors
Dim td As TableDescriptor
      ListView1.Columns.Clear()
      ' A field whose type matches none of these four cases gets no column. Each column header is
      ' the field name, and the row loop below uses it as the lookup key.
      For Each td In shp.TableDescription.TableDescriptors
        Select Case td.fieldType
    Case FieldTypeConstants.nvsFieldTypeCharacter
            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Left)
          Case FieldTypeConstants.nvsFieldTypeDate
            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Center)
          Case FieldTypeConstants.nvsFieldTypeLogical
ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Right)
          Case FieldTypeConstants.nvsFieldTypeNumber
            ListView1.Columns.Add(td.name, 50, HorizontalAlignment.Right)
        End Select
      Next

      'Iterate through all the ShapeObjects and add the record values for 
      'each table descriptor using the column 
      Dim shpObj As ShapeObject
      Dim item As ListViewItem
      Dim i As Integer
      ListView1.Items.Clear()
      For Each shpObj In shp.ShapeObjects
        item = New ListViewItem
        ' A new ListViewItem already has one subitem, so it is set here rather than added, when
        ' there is a column to read it from.
        If ListView1.Columns.Count > 0 Then item.SubItems.Item(0).Text = Trim(shpObj.Record.getFieldByName(ListView1.Columns.Item(0).Text).value)
        ' With 3 columns, i runs from 1 to 2 and adds two more cells, so each row follows the
        ' column order.
        For i = 1 To ListView1.Columns.Count - 1
          item.SubItems.Add(Trim(shpObj.Record.getFieldByName(ListView1.Columns.Item(i).Text).value))
        Next
        ListView1.Items.Add(item)
      Next

      'Refresh our listview to reflect the changes we have made
      ListView1.Update()

      'Enable the save button
      If Not shp Is Nothing Then cmdSaveShapefile.Enabled = True
    End If
  End Sub

Private Sub cmdSaveShapefile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveShapefile.Click
    ' If nothing has been loaded, the else branch disables the button instead of saving.
    If Not shp Is Nothing Then
     SaveFileDialog1.Filter = "*.shp|*.shp"
      SaveFileDialog1.FilterIndex = 0

      'If the user selected a shapefile and did not cancel the save file dialog 
      If SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then
 'Get the filename from the save file dialog
        Dim f As String
        ' The path is split the same way as in the read handler.
        f = SaveFileDialog1.FileName

        'Write the shapefile to the desired location
        If shp.writeShapefile(f.Substring(0, f.LastIndexOf(IO.Path.DirectorySeparatorChar)), f.Substring(f.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)) Then
          ' This shows only when writeShapefile returns True; a False return shows the error box
          ' below.
          MessageBox.Show("Shapefile save successfully.", "SUCCESS", MessageBoxButtons.OK, MessageBoxIcon.Information)
  Else
          MessageBox.Show("Eror while processing shapefile.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If
      End If
    Else
      cmdSaveShapefile.Enabled = False
    End If
  End Sub
End Class
