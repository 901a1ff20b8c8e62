Imports Evdavik.BaseData
Imports Evdavik.BasicApp

''' <summary>
''' The one shell of the test process (Program and CurrentDocument exist once): a document with a
''' name, a tree of a page and a table page below it.
''' </summary>
Public Class TestApp
    Inherits NavBase.Program

    ''' <summary>
    ''' Initialized by Start the first time TestApp is used, so every test in the process shares
    ''' this one started instance.
    ''' </summary>
    Public Shared ReadOnly App As TestApp = Start()
    ''' <summary>
    ''' Receives the step names from StartupStep in call order; the percent values are not kept.
    ''' </summary>
    Public Steps As New List(Of String)

    Private Shared Function Start() As TestApp
        Dim a As New TestApp With {.Appname = "Testapp"}
        a.Init()
        ' Shows the MW that InitDocument assigns, as a PagedFrameWindow.
        a.MW.Show()
        ' An empty argument array, so the handler gets no file name from the command line.
        a.DocumentHandler.ProcessCommandline(New String() {})
        Return a
    End Function

    Public Overrides Sub StartupStep(ByVal percent As Double, ByVal name As String)
        Steps.Add(name)
    End Sub

    Public Overrides Sub InitDocument(ByVal doc As DocTemplate)
        doc.RegisterExtension(New NameExtension)
        ' Created before the handler, which takes this streamer in its constructor.
        m_documentstreamer = New Streamer
        m_documenthandler = New DocumentHandler("Test", ".tst", m_documentstreamer, CurrentDocumentInformation, Me, Appname)
        ' Each AddFileType call adds one extension beside ".tst": compressed, encrypted, or both.
        m_documenthandler.AddFileType(New CompressedFileType("Z", ".tsz", False))
        m_documenthandler.AddFileType(New EncryptedFileType("X", ".tsx", False))
        m_documenthandler.AddFileType(New CompressedEncryptedFileType("ZX", ".tszx", False))
        m_treebuilder = New Tree
        NodeResolver = New Evdavik.Nodes.NodeResolver
        MW = New PagedFrameC.PagedFrameWindow
    End Sub

    Public ReadOnly Property Frame As PagedFrameC.PagedFrameWindow
        Get
            ' Throws InvalidCastException if MW was replaced by another window type.
            Return CType(MW, PagedFrameC.PagedFrameWindow)
        End Get
    End Property

    Public Class NameExtension
        Inherits Extension
        Public Sub New()
            ' "Name" is declared as a string member with AutoCreate switched off.
            AddSpecification(New MemberSpecification("Name", GetType(String)) With {.AutoCreate = False})
        End Sub
    End Class

    Public Class Streamer
        Inherits DocumentStreamer
    End Class

    Public Class Tree
        Inherits TreeBuilder
        ''' <summary>
        ''' Returns one root, "Start", showing a label, with one child, "Tabelle", whose page holds
        ''' a table of a single row (2024, 1.5).
        ''' </summary>
        Protected Overrides Function CreateNodes(ByVal doc As IDocument) As TreeNode()
            Dim t As New DataTable
            t.Columns.Add("Jahr", GetType(Integer))
            t.Columns.Add("Betrag", GetType(Double))
            t.Rows.Add(2024, 1.5)
            Dim seite As New Evdavik.Render.RenderedForm
            seite.Controls.Add(New Evdavik.Elements.Table.TableView With {.Table = t})
            Dim root As New Evdavik.Nodes.FormNode("Start", New Label With {.Text = "Start"})
            root.Nodes.Add(New Evdavik.Nodes.FormNode("Tabelle", seite))
            Return New TreeNode() {root}
        End Function
    End Class
End Class
