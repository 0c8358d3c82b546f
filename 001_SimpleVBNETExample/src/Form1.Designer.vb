Partial Public Class Form1
  Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
Private components As System.ComponentModel.IContainer
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents cmdReadShapefile As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
  Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents cmdSaveShapefile As System.Windows.Forms.Button
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents ListView1 As System.Windows.Forms.ListView

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
    Me.cmdReadShapefile = New System.Windows.Forms.Button
    Me.TabControl1 = New System.Windows.Forms.TabControl
    Me.TabPage2 = New System.Windows.Forms.TabPage
    Me.ListView1 = New System.Windows.Forms.ListView
    Me.TabPage1 = New System.Windows.Forms.TabPage
    Me.TextBox1 = New System.Windows.Forms.TextBox
    Me.cmdSaveShapefile = New System.Windows.Forms.Button
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
    Me.TabControl1.SuspendLayout()
    Me.TabPage2.SuspendLayout()
    Me.TabPage1.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdReadShapefile
    '
    Me.cmdReadShapefile.Location = New System.Drawing.Point(160, 384)
    Me.cmdReadShapefile.Name = "cmdReadShapefile"
    Me.cmdReadShapefile.Size = New System.Drawing.Size(128, 32)
    Me.cmdReadShapefile.TabIndex = 2
    Me.cmdReadShapefile.Text = "Read Shapefile"
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.TabPage2)
    Me.TabControl1.Controls.Add(Me.TabPage1)
    Me.TabControl1.Location = New System.Drawing.Point(8, 8)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(656, 368)
    Me.TabControl1.TabIndex = 4
    '
    'TabPage2
    '
    Me.TabPage2.Controls.Add(Me.ListView1)
    Me.TabPage2.Location = New System.Drawing.Point(4, 22)
    Me.TabPage2.Name = "TabPage2"
    Me.TabPage2.Size = New System.Drawing.Size(648, 342)
    Me.TabPage2.TabIndex = 1
    Me.TabPage2.Text = "Shapefile Records"
    '
    'ListView1
    '
    Me.ListView1.AllowColumnReorder = True
    Me.ListView1.FullRowSelect = True
    Me.ListView1.GridLines = True
    Me.ListView1.Location = New System.Drawing.Point(8, 8)
    Me.ListView1.Name = "ListView1"
    Me.ListView1.Size = New System.Drawing.Size(632, 328)
    Me.ListView1.TabIndex = 0
    Me.ListView1.View = System.Windows.Forms.View.Details
    '
    'TabPage1
    '
    Me.TabPage1.Controls.Add(Me.TextBox1)
    Me.TabPage1.Location = New System.Drawing.Point(4, 22)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Size = New System.Drawing.Size(648, 334)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Code"
    '
    'TextBox1
    '
    Me.TextBox1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TextBox1.Location = New System.Drawing.Point(8, 8)
    Me.TextBox1.Multiline = True
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBox1.Size = New System.Drawing.Size(632, 320)
    Me.TextBox1.TabIndex = 0
    Me.TextBox1.Text = "Imports nvsVBShapefile" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Public Class Form1" & Chr(13) & Chr(10) & "  Inherits System.Windows.Forms.Form" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "  Private shp As Shapefile 'global variable for read/write of shapefiles" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "'#Region "" Windows Form Designer generated cod" & _
    "e """ & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "  Private Sub cmdReadShapefile_Click(ByVal sender As System.Object, ByVal " & _
    "e As System.EventArgs) Handles cmdReadShapefile.Click" & Chr(13) & Chr(10) & "    OpenFileDial" & _
    "og1.Filter = ""*.shp|*.shp""" & Chr(13) & Chr(10) & "    OpenFileDialog1.FilterIndex = 0" & _
    Chr(13) & Chr(10) & Chr(13) & Chr(10) & "    'If the user selected a shapefile and did not cancel t" & _
    "he open file dialog " & Chr(13) & Chr(10) & "    If DialogResult.Cancel <> OpenFileDialog1.S" & _
    "howDialog() Then" & Chr(13) & Chr(10) & "      'Create a new shapefile.  With COM Objects in" & _
    " VB.NET you declare the " & Chr(13) & Chr(10) & "      'object and instantiate it using the obje" & _
    "ct class as shown below." & Chr(13) & Chr(10) & "      shp = New ShapefileClass" & Chr(13) & Chr(10) & _
    Chr(13) & Chr(10) & "      'Get the filename from the open file dialog and read" & Chr(13) & Chr(10) & "      Di" & _
    "m f As String" & Chr(13) & Chr(10) & "      f = OpenFileDialog1.FileName" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "  'Read the" & _
    " shapefile into memory" & Chr(13) & Chr(10) & "      shp.readShapefile(f.Substring(0, f.LastInd" & _
    "exOf(""\"")), f.Substring(f.LastIndexOf(""\"") + 1))" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "      'Create" & _
    " the table headers using the shapefile table description" & Chr(13) & Chr(10) & "      'Note that" & _
    " we use the for each method to iterate through all of " & Chr(13) & Chr(10) & "      'the table de" & _
    "scriptors" & Chr(13) & Chr(10) & "Dim td As TableDescriptor" & Chr(13) & Chr(10) & "      ListView1.C" & _
    "olumns.Clear()" & Chr(13) & Chr(10) & "      For Each td In shp.TableDescription.TableDescrip" & _
    "tors" & Chr(13) & Chr(10) & "        Select Case td.fieldType" & Chr(13) & Chr(10) & "    Case FieldTypeCo" & _
    "nstants.nvsFieldTypeCharacter" & Chr(13) & Chr(10) & "            ListView1.Columns.Add(td.name" & _
    ", 50, HorizontalAlignment.Left)" & Chr(13) & Chr(10) & "          Case FieldTypeConstants.nvsFieldT" & _
    "ypeDate" & Chr(13) & Chr(10) & "            ListView1.Columns.Add(td.name, 50, HorizontalAlignm" & _
    "ent.Center)" & Chr(13) & Chr(10) & "          Case FieldTypeConstants.nvsFieldTypeLogical" & Chr(13) & Chr(10) & "ListVie" & _
    "w1.Columns.Add(td.name, 50, HorizontalAlignment.Right)" & Chr(13) & Chr(10) & "          Case FieldType" & _
    "Constants.nvsFieldTypeNumber" & Chr(13) & Chr(10) & "            ListView1.Columns.Add(td.name, 5" & _
    "0, HorizontalAlignment.Right)" & Chr(13) & Chr(10) & "        End Select" & Chr(13) & Chr(10) & "      Next" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "      'Iterate" & _
    " through all the ShapeObjects and add the record values for " & Chr(13) & Chr(10) & "      'each tab" & _
    "le descriptor using the column " & Chr(13) & Chr(10) & "      Dim shpObj As ShapeObject" & Chr(13) & Chr(10) & "  " & _
    "    Dim fld As RecordField" & Chr(13) & Chr(10) & "      Dim item As ListViewItem" & Chr(13) & Chr(10) & "      Dim" & _
    " i As Integer" & Chr(13) & Chr(10) & "      ListView1.Items.Clear()" & Chr(13) & Chr(10) & "      For Each shp" & _
    "Obj In shp.ShapeObjects" & Chr(13) & Chr(10) & "        item = New ListViewItem" & Chr(13) & Chr(10) & "        i" & _
    "tem.SubItems.Item(0).Text = trim(shpObj.Record.getFieldByName(ListView1.Columns.Item(0).Text)" & _
    ".)value" & Chr(13) & Chr(10) & "        For i = 1 To ListView1.Columns.Count - 1" & Chr(13) & Chr(10) & "     " & _
    "     item.SubItems.Add(Trim(shpObj.Record.getFieldByName(ListView1.Columns.Item(i).Text).valu" & _
    "e))" & Chr(13) & Chr(10) & "        Next" & Chr(13) & Chr(10) & "        ListView1.Items.Add(item)" & Chr(13) & Chr(10) & "      Ne" & _
    "xt" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "      'Refresh our listview to reflect the changes we have" & _
    " made" & Chr(13) & Chr(10) & "      ListView1.Update()" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "      'Enable the save" & _
    " button" & Chr(13) & Chr(10) & "      If Not shp Is Nothing Then cmdSaveShapefile.Enabled = Tru" & _
    "e" & Chr(13) & Chr(10) & "    End If" & Chr(13) & Chr(10) & "  End Sub" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Private Sub cmdSaveShapefile_" & _
    "Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveShapefile." & _
    "Click" & Chr(13) & Chr(10) & "    If Not shp Is Nothing Then" & Chr(13) & Chr(10) & "     SaveFileDialog1.Filter = ""*.shp|" & _
    "*.shp""" & Chr(13) & Chr(10) & "      SaveFileDialog1.FilterIndex = 0" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "      'If the" & _
    " user selected a shapefile and did not cancel the open file dialog " & Chr(13) & Chr(10) & "      If " & _
    "SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then" & Chr(13) & Chr(10) & " 'Get the filename from th" & _
    "e open file dialog" & Chr(13) & Chr(10) & "        Dim f As String" & Chr(13) & Chr(10) & "        f = SaveFileDialog1.F" & _
    "ileName" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "        'Write the shapefile to the desired location" & Chr(13) & Chr(10) & "  " & _
    "      If shp.writeShapefile(f.Substring(0, f.LastIndexOf(""\"")), f.Substring(f.LastIndexOf(" & _
    """\"") + 1)) Then" & Chr(13) & Chr(10) & "          MessageBox.Show(""Shapefile save successfully."", ""S" & _
    "UCCESS"", MessageBoxButtons.OK, MessageBoxIcon.Information)" & Chr(13) & Chr(10) & "  Else" & Chr(13) & Chr(10) & "          " & _
    "MessageBox.Show(""Eror while processing shapefile."", ""ERROR"", MessageBoxButtons.OK, MessageB" & _
    "oxIcon.Hand)" & Chr(13) & Chr(10) & "        End If" & Chr(13) & Chr(10) & "      End If" & Chr(13) & Chr(10) & "    Else" & Chr(13) & Chr(10) & "      cmdSaveShape" & _
    "file.Enabled = False" & Chr(13) & Chr(10) & "    End If" & Chr(13) & Chr(10) & "  End Sub" & Chr(13) & Chr(10) & "End Class"
    Me.TextBox1.WordWrap = False
    '
    'cmdSaveShapefile
    '
    Me.cmdSaveShapefile.Enabled = False
    Me.cmdSaveShapefile.Location = New System.Drawing.Point(384, 384)
    Me.cmdSaveShapefile.Name = "cmdSaveShapefile"
    Me.cmdSaveShapefile.Size = New System.Drawing.Size(128, 32)
    Me.cmdSaveShapefile.TabIndex = 5
    Me.cmdSaveShapefile.Text = "Save Shapefile"
    '
    'Form1
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(672, 421)
    Me.Controls.Add(Me.cmdSaveShapefile)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.cmdReadShapefile)
    Me.MaximizeBox = False
    Me.MaximumSize = New System.Drawing.Size(680, 448)
    Me.MinimumSize = New System.Drawing.Size(680, 448)
    Me.Name = "Form1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "VB.NET Example"
    Me.TabControl1.ResumeLayout(False)
    Me.TabPage2.ResumeLayout(False)
    Me.TabPage1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
