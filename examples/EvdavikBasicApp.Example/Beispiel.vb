Imports Evdavik.BaseData
Imports Evdavik.BasicApp

''' <summary>
''' Beispiel einer Anwendung auf NavBase.Program: ein Dokument mit Firmenname und Umsatztabelle,
''' zwei Seiten im Navigationsbaum. Aufruf: Beispiel.exe [datei.bsp]
''' </summary>
Public Class BeispielProgramm
    Inherits NavBase.Program

    ''' <summary>
    ''' Init may set abort, and then nothing else runs. Command-line arguments are handed to the
    ''' document handler before the message loop starts on MW, the window that InitDocument assigns.
    ''' </summary>
    Public Shared Sub Main(ByVal args As String())
        Dim p As New BeispielProgramm
        p.Init()
        If p.abort Then Return
        p.DocumentHandler.ProcessCommandline(args)
        p.Run(p.MW)
    End Sub

    ''' <summary>
    ''' formats is a field initializer, so the list already exists when the constructor body adds
    ''' the default currency and a second format named percent.
    ''' </summary>
    Public Sub New()
        Appname = "Beispiel"
        formats.Add(New teldarel.common.currency)
        formats.Add(New teldarel.common.currency With {.name = "percent", .text = "%", .digits = 1, .exponent = -2})
    End Sub

    ''' <summary>
    ''' Each call builds a new label because a WinForms control can have only one parent, and the
    ''' splash, licence and about forms each need their own.
    ''' </summary>
    Private Shared Function Logo() As Control
        Return New Label With {.Text = "Beispiel", .Size = New Size(300, 120), .Font = New Font("Arial", 20), .TextAlign = ContentAlignment.MiddleCenter, .BackColor = Color.LightSkyBlue}
    End Function

    Public Overrides Sub startsplash()
        splash = New FormProgressStartup(Logo())
        splash.Show()
    End Sub

    ''' <summary>
    ''' Calls that arrive while splash is Nothing are ignored.
    ''' </summary>
    Public Overrides Sub StartupStep(ByVal percent As Double, ByVal name As String)
        If splash IsNot Nothing Then CType(splash, FormProgressStartup).SetProgress(percent, name)
    End Sub

    ''' <summary>
    ''' DefaultFilename and DefaultExtension are set before the DocumentHandler is constructed,
    ''' because it receives them as arguments. recentfiles is used only after m_documenthandler has
    ''' been assigned.
    ''' </summary>
    Public Overrides Sub InitDocument(ByVal doc As DocTemplate)
        doc.RegisterExtension(New BeispielExtension)
        BaseMainWindow.DefaultFilename = "Beispiel"
        BaseMainWindow.DefaultExtension = ".bsp"
        m_documentstreamer = New BeispielStreamer
        m_documenthandler = New DocumentHandler(BaseMainWindow.DefaultFilename, BaseMainWindow.DefaultExtension, m_documentstreamer, CurrentDocumentInformation, Me, Appname)
        ' Three more file types, each with its own extension, are added next to the handler's own
        ' type.
        m_documenthandler.AddFileType(New CompressedFileType("Komprimiert", ".bspz", False))
        m_documenthandler.AddFileType(New EncryptedFileType("Verschlüsselt", ".bspx", False))
        m_documenthandler.AddFileType(New CompressedEncryptedFileType("Komprimiert und verschlüsselt", ".bspzx", False))
        m_treebuilder = New BeispielBaum
        NodeResolver = New Evdavik.Nodes.NodeResolver
        ' The window is stored in MW before its File and Exit menus are handed to the recent-file
        ' list.
        Dim w As New PagedFrameC.PagedFrameWindow With {.Size = New Size(800, 560)}
        MW = w
        DocumentHandler.recentfiles.initmenu(w.FileMenu, w.ExitMenu)
        Dim info As New teldarel.common.menu With {.items = {New teldarel.common.menuitem With {.titel = "Projektseite", .link = "README.md"}}}
        Dim im As New InfoMenu(w.MainMenuStrip, info)
        ' The menu item created next uses the same command name, Licence.
        Commands.SetCommand("Licence", AddressOf CmdLicence)
        w.HelpMenu.DropDownItems.Add(CreateMenuItem("Licence", "Lizenz eingeben..."))
        ' Each time the options dialog collects its pages, a number format tab is added for this
        ' program's formats.
        AddHandler OptionsPageManager.AddOptions, AddressOf OnNumberFormats
    End Sub

    Private ReadOnly formats As New teldarel.common.NumberFormats

    ''' <summary>
    ''' The page receives the same list object, not a copy, so changes applied on the page stay in
    ''' formats.
    ''' </summary>
    Private Sub OnNumberFormats(ByVal tc As TabControl, ByVal form As IFormOptions)
        tc.TabPages.Add(New TabbedControl(New NumberFormatPage(form, formats)))
    End Sub

    Private Sub CmdLicence()
        Using f As New FormStart With {.Logo = Logo()}
            f.ShowDialog(MainWindow)
        End Using
    End Sub

    Public Overrides Sub CmdHelpAbout()
        Using f As New FormAbout(Logo())
            f.ShowDialog(MainWindow)
        End Using
    End Sub
End Class

''' <summary>
''' One row of the Umsatz list that is stored in the document and shown as a table.
''' </summary>
Public Class Umsatz
    Public Jahr As Integer
    Public Betrag As Double
End Class

Public Class BeispielExtension
    Inherits Extension
    Public Sub New()
        ' Firma turns off AutoCreate. Umsatz keeps the default, and CreateNodes casts and uses
        ' that list without checking for Nothing.
        AddSpecification(New MemberSpecification("Firma", GetType(String)) With {.AutoCreate = False})
        AddSpecification(New MemberSpecification("Umsatz", GetType(List(Of Umsatz))))
    End Sub
End Class

''' <summary>
''' Adds nothing to DocumentStreamer. InitDocument creates this type and passes it to the
''' DocumentHandler.
''' </summary>
Public Class BeispielStreamer
    Inherits DocumentStreamer
End Class

''' <summary>
''' "Firma" zeigt den Namen zum Bearbeiten, darunter "Umsatz" die Tabelle der Umsätze.
''' </summary>
Public Class BeispielBaum
    Inherits TreeBuilder

    ''' <summary>
    ''' The result is a single branch: Firma is the root and Umsatz its only child, so
    ''' TreeBuilder.BuildTree selects Firma first.
    ''' </summary>
    Protected Overrides Function CreateNodes(ByVal doc As IDocument) As TreeNode()
        Dim name As New TextBox With {.Text = CStr(doc("Firma"))}
        ' Every text change writes the name back into the document and marks the document unsaved.
        ' The value is not collected at save time.
        AddHandler name.TextChanged, Sub()
                                         doc("Firma") = name.Text
                                         NavBase.Program.CurrentDocumentInformation.IsUnsaved = True
                                     End Sub
        Dim firma As New Evdavik.Nodes.FormNode("Firma", name)
        Dim t As New DataTable("Umsatz")
        t.Columns.Add("Jahr", GetType(Integer))
        t.Columns.Add("Betrag", GetType(Double))
        Dim liste As List(Of Umsatz) = CType(doc("Umsatz"), List(Of Umsatz))
        ' An empty list gets two sample rows added to the document's own list, so they are saved
        ' with the document.
        If liste.Count = 0 Then liste.AddRange({New Umsatz With {.Jahr = 2023, .Betrag = 1200}, New Umsatz With {.Jahr = 2024, .Betrag = 1350}})
        ' The DataTable is filled once from the list. No handler here writes edits made in the
        ' table view back into the list.
        For Each u As Umsatz In liste
            t.Rows.Add(u.Jahr, u.Betrag)
        Next
        Dim seite As New Evdavik.Render.RenderedForm
        seite.Controls.Add(New Evdavik.Elements.Table.TableView With {.Table = t, .Dock = DockStyle.Fill})
        firma.Nodes.Add(New Evdavik.Nodes.FormNode("Umsatz", seite))
        Return New TreeNode() {firma}
    End Function
End Class
