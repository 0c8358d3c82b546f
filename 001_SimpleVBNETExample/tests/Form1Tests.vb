''' <summary>
''' Drives Form1 the way a user would: each test copies the test data into a fresh work folder,
''' shows a new form, clicks its buttons and answers the modal dialogs those clicks open. While a
''' click blocks inside a dialog, the modal loop still pumps messages, so a timer on the UI thread
''' finds each dialog and fills it in. The STA apartment is required by WinForms and the common file
''' dialogs. Tests then check the tab pages, the list view rows (flattened by Rows into strings like
''' those in Towns) and the Save button, and every save test reads a shapefile first.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class Form1Tests
  Private form As Form1
  Private folder As String

  <SetUp>
  Public Sub Open()
    ' One folder that stays: the file dialog reopens in the folder it last showed and fails where that is gone.
    folder = Path.Combine(TestContext.CurrentContext.TestDirectory, "work")
    ' Deleting before recreating removes files left by earlier tests, such as copy.shp, so each
    ' test sees only the copied test data.
    If Directory.Exists(folder) Then Directory.Delete(folder, True)
    Directory.CreateDirectory(folder)
    For Each file As String In Directory.GetFiles(Path.Combine(TestContext.CurrentContext.TestDirectory, "testdata"))
      IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
    Next
    form = New Form1()
    form.Show()
  End Sub

  <TearDown>
  Public Sub Close()
    form.Dispose()
  End Sub

  Private Function Find(Of T As Control)(name As String) As T
    ' The search includes nested containers, and Single throws unless exactly one control has this
    ' name.
    Return CType(form.Controls.Find(name, True).Single(), T)
  End Function

  Private Shared Function ButtonOf(parent As Control, text As String) As Button
    For Each child As Control In parent.Controls
      ' This is a depth-first search: a control that is not the wanted button has its children
      ' searched, and Nothing comes back when no button has exactly this text.
      Dim found As Button = If(TypeOf child Is Button AndAlso child.Text = text, CType(child, Button), ButtonOf(child, text))
      If found IsNot Nothing Then Return found
    Next
    Return Nothing
  End Function

  ''' <summary>Clicks a button of the form and answers each dialog that opens in turn, as a user would:
  ''' "text>Button" types text into the focused box and clicks the button. Returns the dialogs' captions.</summary>
  Private Function Click(button As String, ParamArray answers As String()) As List(Of String)
    Dim captions As New List(Of String)
    Dim pending As New Queue(Of String)(answers)
    Dim answered As New HashSet(Of Form)
    Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
    AddHandler timer.Tick,
      Sub(sender, e)
        ' The last modal form other than the main form is the innermost dialog currently open.
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot form AndAlso f.Modal)
        If dialog Is Nothing OrElse Not answered.Add(dialog) Then Return ' once: the click may not have closed it by the next tick
        captions.Add(dialog.Text)
        ' "C:\work\towns.shp>Open" splits into the path and "Open", and ">OK" splits into empty
        ' text and "OK". Once the answers run out, each further dialog gets "Cancel".
        Dim answer As String() = If(pending.Count > 0, pending.Dequeue().Split(">"c), New String() {"", "Cancel"})
        ' Empty text leaves the focused box as it is.
        If answer(0) <> "" Then dialog.ActiveControl.Text = answer(0)
        ' The click is queued rather than made now, so the tick handler returns before the dialog
        ' closes and its caller resumes.
        dialog.BeginInvoke(New MethodInvoker(AddressOf ButtonOf(dialog, answer(1)).PerformClick))
      End Sub
    timer.Start()
    Find(Of Button)(button).PerformClick()
    ' The click has returned, so no dialog of this click remains to be answered.
    timer.Dispose()
    Return captions
  End Function

  Private Function Rows() As String()
    Return Find(Of ListView)("ListView1").Items.Cast(Of ListViewItem)().Select(
      Function(item) String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(cell) cell.Text))).ToArray()
  End Function

  ''' <summary>
  ''' Each entry gives NAME, BORN, OK and SIZE in column order, joined by "|" as in Rows.
  ''' </summary>
  Private Shared ReadOnly Towns As String() = {"town 1|20010102|T|100", "town 2|20020102|F|200", "town 3|20030102|T|300"}

  <Test>
  Public Sub StartShowsBothTabsTheCodeAndADisabledSave()
    Dim tabs = Find(Of TabControl)("TabControl1").TabPages.Cast(Of TabPage)().Select(Function(page) page.Text)
    Assert.That(tabs, [Is].EqualTo({"Shapefile Records", "Code"}))
    StringAssert.Contains("cmdReadShapefile_Click", Find(Of TextBox)("TextBox1").Text)
    Assert.That(Find(Of Button)("cmdSaveShapefile").Enabled, [Is].False)
  End Sub

  <Test>
  Public Sub ReadFillsAColumnPerFieldAndARowPerShape()
    Assert.That(Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") & ">Open"), [Is].EqualTo({"Open"}))
    Dim columns = Find(Of ListView)("ListView1").Columns.Cast(Of ColumnHeader)().Select(Function(column) column.Text)
    Assert.That(columns, [Is].EqualTo({"NAME", "BORN", "OK", "SIZE"}))
    Assert.That(Rows(), [Is].EqualTo(Towns))
    Assert.That(Find(Of Button)("cmdSaveShapefile").Enabled, [Is].True)
  End Sub

  <Test>
  Public Sub CancelledReadChangesNothing()
    Click("cmdReadShapefile", ">Cancel")
    Assert.That(Find(Of ListView)("ListView1").Columns.Count, [Is].EqualTo(0))
    Assert.That(Find(Of Button)("cmdSaveShapefile").Enabled, [Is].False)
  End Sub

  <Test>
  Public Sub SaveWritesTheShapefileUnderANewName()
    Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") & ">Open")
    Dim copy As String = Path.Combine(folder, "copy.shp")
    ' The Save As dialog gets the new path, and the message box that follows is acknowledged with
    ' OK.
    Assert.That(Click("cmdSaveShapefile", copy & ">Save", ">OK"), [Is].EqualTo({"Save As", "SUCCESS"}))
    ' With the list cleared, the rows checked below can only come from reading the copy.
    Find(Of ListView)("ListView1").Items.Clear()
    Click("cmdReadShapefile", copy & ">Open")
    Assert.That(Rows(), [Is].EqualTo(Towns))
  End Sub

  <Test>
  Public Sub SaveThatCannotWriteShowsTheErrorBox()
    Click("cmdReadShapefile", Path.Combine(folder, "towns.shp") & ">Open")
    ' A directory named copy.dbf occupies the path of the attribute file that belongs next to
    ' copy.shp, so the save cannot write it.
    Directory.CreateDirectory(Path.Combine(folder, "copy.dbf"))
    Dim captions = Click("cmdSaveShapefile", Path.Combine(folder, "copy.shp") & ">Save", ">OK")
    Assert.That(captions, [Is].EqualTo({"Save As", "ERROR"}))
  End Sub

  <Test>
  Public Sub SaveBeforeAnyReadDisablesTheButton()
    Dim save = Find(Of Button)("cmdSaveShapefile")
    save.Enabled = True
    ' With nothing read, the click opens no dialog, so no captions are returned.
    Assert.That(Click("cmdSaveShapefile"), [Is].Empty)
    Assert.That(save.Enabled, [Is].False)
  End Sub
End Class
