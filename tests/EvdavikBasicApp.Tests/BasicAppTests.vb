Imports Evdavik.BasicApp
Imports Evdavik.Nodes

''' <summary>
''' All tests share one TestApp and run one after another (see the assembly attribute). Each test
''' therefore finds the node and document that the previous test left, and sets up its own state
''' with CmdFileNew or GotoTable.
''' </summary>
Public Class BasicAppTests
    Private ReadOnly app As TestApp = TestApp.App

    ''' <summary>
    ''' A GUID makes every temp name unique, so a run never opens a file left by an earlier run. The
    ''' files are not deleted here.
    ''' </summary>
    Private Function Temp(ByVal ext As String) As String
        Return Path.Combine(Path.GetTempPath(), "bat" & Guid.NewGuid().ToString("N") & ext)
    End Function

    ''' <summary>
    ''' Navigates by full path to the first child of the first root node, the page B1 expects to be
    ''' titled Tabelle.
    ''' </summary>
    Private Sub GotoTable()
        Dim start As FormNode = CType(app.TreeView.Nodes(0), FormNode)
        start.GotoNode(start.Nodes(0).FullPath)
    End Sub

    <Fact>
    Public Sub B1_ShellStartsWithTreeNavigationAndHistory()
        Assert.False(app.abort)
        app.DocumentHandler.CmdFileNew()
        ' Steps holds each startup step name in order, so this checks the whole startup sequence,
        ' not just that startup finished.
        Assert.Equal({"Catalog", "Language Options", "Manager", "Document", "Option Pages", "Modules", "Versions"}, app.Steps.ToArray())
        Assert.Equal("Testapp", app.MW.Text)
        GotoTable()
        Assert.Equal("Tabelle", app.CurrentNode.Text)
        ' After one navigation the back button is enabled, and Step(-1) below returns to Start.
        Assert.True(CType(app.MW.Controls.Find("MainToolStrip", True)(0), ToolStrip).Items("BackwardTool").Enabled)
        ' The shown page must be the last child of its container, as the detail panel adds the
        ' page after the heading.
        Assert.Same(app.CurrentNode.control(), app.CurrentNode.control().Parent.Controls(app.CurrentNode.control().Parent.Controls.Count - 1))
        Assert.True(app.Navigator.Step(-1))
        Assert.Equal("Start", app.CurrentNode.Text)
        Assert.Same(app.CurrentNode, app.TreeView.SelectedNode)
        ' The detail panel paints the heading inside its table.
        Using p As New DetailPanel1(New Label With {.BackColor = Color.Black}), bmp As New Bitmap(146, 146), g As Graphics = Graphics.FromImage(bmp)
            ' The clip covers the whole panel. Pixel (20,10) lies inside the black heading label
            ' in the top row, so black there shows the heading was drawn.
            p.PaintToGraphic(g, New Rectangle(0, 0, 146, 146))
            Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(20, 10).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub B2_DocumentSavedOpenedAndListedAsRecent()
        Dim file As String = Temp(".tst")
        app.DocumentHandler.CmdFileNew()
        CType(app.CurrentDocument, Evdavik.BaseData.XMLBasedDocument)("Name") = "Müller & Co"
        ' The flag is set by hand so the assertion after the save shows that saving clears it.
        NavBase.Program.CurrentDocumentInformation.IsUnsaved = True
        Assert.True(app.DocumentHandler.DoFileSave(file, Nothing))
        Assert.False(NavBase.Program.CurrentDocumentInformation.IsUnsaved)
        Assert.Equal("Testapp - " & Path.GetFileNameWithoutExtension(file), app.MW.Text)
        app.DocumentHandler.CmdFileNew()
        ' The new document has no Name, so the value seen after reopening must come from the file.
        Assert.Null(app.CurrentDocument("Name"))
        app.DocumentHandler.DoFileOpen(file, False, Nothing)
        Assert.Equal("Müller & Co", app.CurrentDocument("Name"))
        Assert.Equal(file, app.DocumentHandler.recentfiles.MostRecent())
        ' A save that fails on a full disk is reported and still closes the file.
        Dim voll As New VolleDatei
        ' A failed save shows a modal message box. This timer closes the first visible form other
        ' than the main window, so the test does not block.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot app.MW AndAlso f.Visible)
                               If box IsNot Nothing Then t.Stop() : box.Close()
                           End Sub
        t.Start()
        ' With the box closed, DoFileSave reports the failure by returning False instead of
        ' throwing.
        Assert.False(app.DocumentHandler.DoFileSave(Temp(".tsx"), voll))
        t.Stop()
        ' A closed MemoryStream reports CanWrite as False, so this shows the stream was closed
        ' even though the write failed.
        Assert.False(voll.Platte.CanWrite)
    End Sub

    ''' <summary>An encrypted file type on a disk that takes only its 8 header bytes.</summary>
    Private Class VolleDatei
        Inherits FileType
        ''' <summary>
        ''' One disk per file type instance, so the test can inspect it after the save.
        ''' </summary>
        Public ReadOnly Platte As New VollePlatte
        Public Sub New()
            MyBase.New("Voll", ".tsx", False)
        End Sub
        ''' <summary>
        ''' The file name and mode are ignored, and every stream is written to the same in-memory
        ''' disk.
        ''' </summary>
        Public Overrides Function CreateStream(Filename As String, OpenReadOnly As Boolean, mode As FileMode) As IBaseStream
            Return New EncryptedNetworkFile(New MemoryFile(Platte))
        End Function
    End Class

    Private Class VollePlatte
        Inherits MemoryStream
        Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
            ' For example, 8 bytes written at position 0 fit (0 + 8 = 8), but any further byte at
            ' position 8 gives 9 and throws.
            If Position + count > 8 Then Throw New IOException("Kein Platz")
            MyBase.Write(buffer, offset, count)
        End Sub
    End Class

    <Fact>
    Public Sub B3_AllFourFileTypesReadBackWhatTheyWrote()
        ' Each extension selects one of the test app's file types, and the first two bytes written
        ' differ between them.
        For Each ext As String In {".tst", ".tsz", ".tsx", ".tszx"}
            Dim file As String = Temp(ext)
            app.DocumentHandler.CmdFileNew()
            app.CurrentDocument("Name") = "Typ" & ext
            Assert.True(app.DocumentHandler.DoFileSave(file, Nothing))
            ' Only the first two bytes are compared. The plain type must begin with the XML
            ' declaration characters <?.
            Dim head As Byte() = IO.File.ReadAllBytes(file).Take(2).ToArray()
            Select Case ext
                Case ".tsz" : Assert.Equal(New Byte() {&H1F, &H8B}, head)
                Case ".tsx", ".tszx" : Assert.Equal(New Byte() {&H48, &H50}, head)
                Case Else : Assert.Equal(New Byte() {AscW("<"c), AscW("?"c)}, head)
            End Select
            ' A fresh document is created before reopening, so a matching Name proves the file
            ' round-tripped instead of the old document staying in memory.
            app.DocumentHandler.CmdFileNew()
            app.DocumentHandler.DoFileOpen(file, False, Nothing)
            Assert.Equal("Typ" & ext, app.CurrentDocument("Name"))
        Next
    End Sub

    <Fact>
    Public Sub B4_OptionsDialogAppliesItsPages()
        Dim firma As Label
        Using fo As New FormOptions
            ' Fills the dialog's tabs with every registered options page, and the Find calls below
            ' look for controls on those pages.
            app.OptionsPageManager.OnAddOptions(fo.TabControl1, fo)
            ' Find with True searches nested controls, so a page control is found by name
            ' whichever tab holds it.
            CType(fo.Controls.Find("MaximumMRU", True)(0), NumericUpDown).Value = 2
            CType(fo.Controls.Find("HeaderLeft", True)(0), TextBox).Text = "&f"
            Dim nf As New teldarel.common.NumberFormats
            nf.Add(New teldarel.common.currency With {.exponent = 3})
            fo.TabControl1.TabPages.Add(New TabbedControl(New NumberFormatPage(fo, nf)))
            CType(fo.Controls.Find("CurrencyText", True)(0), TextBox).Text = "CHF"
            fo.Show()
            ' The dialog is shown, tab 1 is selected and pending messages are processed before the
            ' Company label is looked up.
            fo.TabControl1.SelectedIndex = 1
            Application.DoEvents()
            firma = CType(fo.Controls.Find("Company", True)(0), Label)
            ' One Apply click must apply every page: the MRU limit, the print header and the
            ' number format list.
            fo.ApplyButton.PerformClick()
            Assert.Equal(2, app.DocumentHandler.recentfiles.maxfiles)
            Assert.Equal("&f", CType(Evdavik.GlobalRes.My.Settings.Item("Printing"), Evdavik.Render.HeaderFooter).header(0))
            Assert.Equal("CHF", nf.currency.text)
            ' The exponent that was set on the list before the page was built is still 3 after
            ' Apply.
            Assert.Equal(3, nf.currency.exponent)
        End Using
        ' The closed dialog's print page no longer follows culture changes.
        firma.Text = ""
        ' Assigning the same culture again runs the culture change handling. The cleared label
        ' staying empty shows the disposed dialog's page no longer responds to it.
        Evdavik.GlobalRes.Resources.Culture = Evdavik.GlobalRes.Resources.Culture
        Assert.Equal("", firma.Text)
        ' Restores the limit of 4 for the tests that follow, since they share the app.
        app.DocumentHandler.recentfiles.maxfiles = 4
    End Sub

    <Fact>
    Public Sub B5_PreviewPrintsHeaderAndFooterLines()
        Dim hf As Evdavik.Render.HeaderFooter = CType(Evdavik.GlobalRes.My.Settings.Item("Printing"), Evdavik.Render.HeaderFooter)
        ' Slot 1 of the header gets page codes. How they expand is checked with Expand at the end.
        hf.header(1) = "Seite &p von &n"
        GotoTable()
        Using pd As Evdavik.Render.HeadedPrintDocument = app.PrintManager.CreatePrintDocument()
            ' Mono prints only with an installed printer: the page is drawn as PrintDocument.Print would.
            Dim bmp As New Bitmap(850, 1100)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            Const f As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' OnBeginPrint and OnPrintPage are protected, so they are invoked through reflection,
            ' in the order Print would call them.
            GetType(Drawing.Printing.PrintDocument).GetMethod("OnBeginPrint", f).Invoke(pd, {New Drawing.Printing.PrintEventArgs})
            ' The margin box starts at y = 100, so the header should fall in rows 60 to 99 and the
            ' page content in rows 100 to 999.
            Dim e As New Drawing.Printing.PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
            GetType(Drawing.Printing.PrintDocument).GetMethod("OnPrintPage", f).Invoke(pd, {e})
            g.Dispose()
            ' Samples every second column in the row range and returns True as soon as one opaque
            ' pixel is darker than half brightness.
            Dim dunkel = Function(von As Integer, bis As Integer) As Boolean
                             For x As Integer = 0 To bmp.Width - 1 Step 2
                                 For y As Integer = von To bis
                                     If bmp.GetPixel(x, y).GetBrightness() < 0.5 AndAlso bmp.GetPixel(x, y).A > 0 Then Return True
                                 Next
                             Next
                             Return False
                         End Function
            Assert.True(dunkel(60, 99))
            ' The table, a child control of the page "Tabelle", lies within the margins.
            Assert.True(dunkel(100, 999))
        End Using
        ' &p and &n become the page number and the page count: 2 and 3 give Seite 2 von 3.
        Assert.Equal("Seite 2 von 3", Evdavik.Render.HeaderFooter.Expand("Seite &p von &n", 2, 3, "", "", Date.Now, Date.Now))
    End Sub

    <Fact>
    Public Sub B6_TablesExportedToExcel()
        GotoTable()
        ' The command's handler is invoked directly. The test then inspects the most recently
        ' created Excel.Application.
        app.Commands("ExcelExport").Handler.Invoke(Nothing, EventArgs.Empty)
        Dim xl As Excel.Application = Excel.Application.Last
        Assert.True(xl.Visible)
        ' Row 1 holds the column names and row 2 the first data row.
        Assert.Equal("Jahr", xl.ActiveSheet.Cells(1, 1).Value)
        Assert.Equal(2024, xl.ActiveSheet.Cells(2, 1).Value)
        Assert.Equal(1.5, xl.ActiveSheet.Cells(2, 2).Value)
        ' A first table without rows leaves the later ones in one export, one below the other.
        Dim seite As New Evdavik.Render.RenderedForm
        ' An empty table followed by two copies of the current table. The table has one data row
        ' (see B9), so the first copy fills rows 1 and 2, and the second copy's header is expected
        ' in row 4.
        For Each t As DataTable In {New DataTable, app.CurrentNode.GetTables()(0).GetTable(), app.CurrentNode.GetTables()(0).GetTable()}
            seite.Controls.Add(New Evdavik.Elements.Table.TableView With {.Table = t})
        Next
        ' Added as the root's second child, so Nodes(1) below navigates to the new page.
        app.TreeView.Nodes(0).Nodes.Add(New FormNode("Tabellen", seite))
        CType(app.TreeView.Nodes(0), FormNode).GotoNode(app.TreeView.Nodes(0).Nodes(1).FullPath)
        app.Commands("ExcelExport").Handler.Invoke(Nothing, EventArgs.Empty)
        Assert.Equal("Jahr", Excel.Application.Last.ActiveSheet.Cells(4, 1).Value)
    End Sub

    <Fact>
    Public Sub B7_HelpCommandsFollowTheHelpFile()
        Dim contents As ToolStripItem = app.Frame.HelpMenu.DropDownItems("HelpContents")
        ' The Contents item is enabled only while a help file is set. The help file is emptied
        ' again afterwards for the tests that follow.
        app.Help.helpfile = ""
        Assert.False(contents.Enabled)
        app.Help.helpfile = "hilfe.chm"
        Assert.True(contents.Enabled)
        app.Help.helpfile = ""
        ' Help on the focused detail panel with no page shown returns.
        Using f As New Form, p As New DetailPanel1(Nothing)
            f.Controls.Add(p)
            f.Show()
            p.Focus()
            Dim hilfe As Reflection.MethodInfo = GetType(DetailPanel1).GetMethod("DetailPanel_HelpRequested", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Runs on a worker thread with a 5-second limit, so a help search that never ends
            ' fails the test instead of hanging it. Here the panel itself holds the focus and none
            ' of its children do.
            Assert.True(Threading.Tasks.Task.Run(Sub() hilfe.Invoke(p, {p, New HelpEventArgs(Point.Empty)})).Wait(5000))
        End Using
        ' Help with no node selected shows nothing and throws nothing.
        app.TreeView.SelectedNode = Nothing
        ' With no selected node, help must return without showing anything or throwing.
        app.Help.OnTreeViewHelpRequested(app.MW, New HelpEventArgs(Point.Empty))
    End Sub

    <Fact>
    Public Sub B8_StartupProgressAndLicenceRefused()
        Using f As New FormProgressStartup(New Label With {.Size = New Size(100, 40)})
            ' The progress value is a fraction: 0.7 puts the bar at 70.
            f.SetProgress(0.7, "Modules")
            Assert.Equal(70, CType(f.Controls.Find("ProgressBar1", True)(0), ProgressBar).Value)
        End Using
        Dim s As New Setupoptions With {.UserName = "A", .CompanyName = "B"}
        ' The licence check refuses a number both with and without a holder object.
        Assert.False(s.SetID("1234-5678-9012", New Something))
        Assert.False(s.SetID("", Nothing))
    End Sub

    <Fact>
    Public Sub B9_CurrentNodeCopiesItsTableAsText()
        GotoTable()
        Dim d As DataObject = app.CurrentNode.GetCopyDataObject()
        ' The text copy separates columns with tabs and ends each row with CRLF. The amount is
        ' formatted with the current culture, which is why ToString is used.
        Assert.Equal("Jahr" & vbTab & "Betrag" & vbCrLf & "2024" & vbTab & (1.5).ToString() & vbCrLf, d.GetData(DataFormats.UnicodeText))
    End Sub

    <Fact>
    Public Sub RecentFilesKeepTheLimitAndMoveReopenedFilesToTheFront()
        Dim r As New RecentFileList
        ' Adding c again moves it to the front instead of listing it twice. With a limit of 4, a
        ' to e then c leaves c, e, d, b.
        For Each f As String In {"a", "b", "c", "d", "e", "c"}
            r.AddFile(f)
        Next
        Assert.Equal({"c", "e", "d", "b"}, r.MRU)
        ' Lowering the limit drops the oldest entries at once.
        r.maxfiles = 2
        Assert.Equal({"c", "e"}, r.MRU)
    End Sub

    <Fact>
    Public Sub ReadOnlyOpenedFileRefusesWriting()
        Dim file As String = Temp(".tst")
        IO.File.WriteAllText(file, "<a/>")
        ' The second argument opens the file read-only, so Open(True) must throw instead of
        ' returning a stream.
        Dim n As New NetworkFile(file, True, FileMode.Open)
        Assert.False(n.CanWrite())
        Assert.Throws(Of InvalidOperationException)(Function() n.Open(True))
        n.Close(True)
    End Sub

    <Fact>
    Public Sub WaitCursorNests()
        ' Begin and End nest by count: the wait cursor stays until there are as many Ends as
        ' Begins. The extra End below does not stop the next Begin from showing the wait cursor
        ' again.
        app.BeginWaitCursor()
        app.BeginWaitCursor()
        app.EndWaitCursor()
        Assert.Equal(Cursors.WaitCursor, app.MW.Cursor)
        app.EndWaitCursor()
        app.EndWaitCursor()
        Assert.Equal(Cursors.Default, app.MW.Cursor)
        app.BeginWaitCursor()
        Assert.Equal(Cursors.WaitCursor, app.MW.Cursor)
        app.EndWaitCursor()
    End Sub
End Class
