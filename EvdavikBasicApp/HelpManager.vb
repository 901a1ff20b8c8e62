' Routes help requests to a help file shown with System.Windows.Forms.Help, with
' NavBase.Program.MainWindow as the owner window. AddCommands registers the index, search and
' contents handlers on a CommandAgent and enables them only while helpfile is non-empty. Setting
' helpfile after AddCommands re-evaluates that state. OnTreeViewHelpRequested chooses a page for
' the selected tree node in a fixed order: the node's IHelpPage indexer, then a HelpAttribute url
' on the node's type, then the node text as a keyword. The three commands and ContextHelp return
' without showing anything while helpfile is empty.
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Forms
Imports Evdavik.BaseCtrl

''' <summary>
''' Context sensitive help provider for BasisMainWindow
''' Access to help by command, and TreeView-HelpRequest
''' </summary>
Public Class HelpManager

    Private m_helpfile As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Shows contents of helpfile
    ''' </summary>
    Public Sub CmdHelpContents(ByVal sender As Object, ByVal e As System.EventArgs)
        If String.IsNullOrEmpty(m_helpfile) Then Return
        System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile)
    End Sub

    ''' <summary>
    ''' Displays index of helpfile
    ''' </summary>
    Public Sub CmdHelpIndex(ByVal sender As Object, ByVal e As System.EventArgs)
        If String.IsNullOrEmpty(m_helpfile) Then Return
        System.Windows.Forms.Help.ShowHelpIndex(NavBase.Program.MainWindow, m_helpfile)
    End Sub

    ''' <summary>
    ''' Searchdialog for helpfile
    ''' </summary>
    Public Sub CmdHelpSearch(ByVal sender As Object, ByVal e As System.EventArgs)
        ' In VB a string compared with "" by = is also equal when it is Nothing, so this matches
        ' the IsNullOrEmpty checks above.
        If m_helpfile = "" Then Exit Sub
        ' HelpNavigator.Find opens the search view; the empty parameter starts it without a search
        ' term.
        System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile, HelpNavigator.Find, "")
    End Sub

    ''' <summary>
    ''' Display Context specific Helppage
    ''' </summary>
    ''' <param name="sender">Control|MenuItem</param>
    ''' <param name="hlpevent"></param>
    ''' <remarks></remarks>
    Public Sub OnTreeViewHelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' page stays Nothing unless an IHelpPage supplies one, and that decides which fallback
        ' below runs.
        Dim node As TreeNode, page As String = Nothing

        If TypeOf sender Is System.Windows.Forms.TreeView Then
            node = DirectCast(sender, TreeView).SelectedNode
            If TypeOf node Is IHelpPage Then
                ' The IHelpPage default indexer is queried with String.Empty.
                page = DirectCast(node, IHelpPage)(String.Empty)
                If Not String.IsNullOrEmpty(page) Then ContextHelp(page)
                ' Handled is set even when the node returns no page, and the attribute and keyword
                ' fallbacks below still run.
                hlpevent.Handled = True
            End If
        End If

        ' A PagedFrameWindow sender is resolved through its TreeView1, with the same IHelpPage
        ' handling as a plain TreeView.
        If TypeOf sender Is PagedFrameC.PagedFrameWindow Then
            node = DirectCast(sender, PagedFrameC.PagedFrameWindow).TreeView1.SelectedNode
            If TypeOf node Is IHelpPage Then
                page = DirectCast(node, IHelpPage)(String.Empty)
                If Not String.IsNullOrEmpty(page) Then ContextHelp(page)
                hlpevent.Handled = True
            End If
        End If

        ' Without a selected node, or from another sender, there is no node to show help for.
        If node Is Nothing Then Exit Sub

        If String.IsNullOrEmpty(page) Then
            ' Only attributes declared directly on the node's type count, because inherit is
            ' False, and only the first one found is used.
            Dim a() As HelpAttribute = DirectCast(node.GetType().GetCustomAttributes(GetType(HelpAttribute), False), HelpAttribute())
            If a.Length > 0 Then
                page = a(0).url
                ContextHelp(page)
                hlpevent.Handled = True
            End If
        End If

        If String.IsNullOrEmpty(page) Then
            ' As a last resort the node text is passed as a help keyword. Handled is not set on
            ' this path.
            System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile, node.Text)
        End If

    End Sub
    ''' <summary>
    ''' Display context speciefic Helppage
    ''' </summary>
    ''' <param name="page"></param>
    ''' <remarks></remarks>
    Public Sub ContextHelp(ByVal page As String)
        If m_helpfile = "" Then Exit Sub
        If Not String.IsNullOrEmpty(page) Then
            ' A non-empty page makes two calls: one with the table of contents navigator, then one
            ' with the topic page itself.
            System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile, HelpNavigator.TableOfContents, page)
            System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile, HelpNavigator.Topic, page)
        Else
            ' Without a page, it opens the table of contents and then the file's default view.
            System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile, HelpNavigator.TableOfContents)
            System.Windows.Forms.Help.ShowHelp(NavBase.Program.MainWindow, m_helpfile)
        End If
    End Sub

    ''' <summary>
    ''' Access to Helpfilename - enables the help commands of CommandAgent
    ''' </summary>
    Public Property helpfile() As String
        Get
            Return Me.m_helpfile
        End Get
        Set(ByVal Value As String)
            Me.m_helpfile = Value
            If m_agent IsNot Nothing Then
                ' All three commands follow the same rule: enabled exactly when a help file name
                ' is set.
                m_agent("HelpIndex").Enabled = Not String.IsNullOrEmpty(Value)
                m_agent("HelpSearch").Enabled = Not String.IsNullOrEmpty(Value)
                m_agent("HelpContents").Enabled = Not String.IsNullOrEmpty(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' m_agent stays Nothing until AddCommands runs, which is why the helpfile setter checks it.
    ''' </summary>
    Protected m_agent As Commands.CommandAgent

    ''' <summary>
    ''' Adds command callbacks to Agent
    ''' </summary>
    ''' <param name="agent">Commmandagent</param>
    Public Sub AddCommands(ByVal agent As Commands.CommandAgent)
        ' The agent is stored before the commands are registered, so later helpfile changes update
        ' its enabled flags.
        m_agent = agent
        agent.SetCommand("HelpIndex", AddressOf CmdHelpIndex)
        agent.SetCommand("HelpSearch", AddressOf CmdHelpSearch)
        agent.SetCommand("HelpContents", AddressOf CmdHelpContents)

        m_agent("HelpIndex").Enabled = Not String.IsNullOrEmpty(helpfile)
        m_agent("HelpSearch").Enabled = Not String.IsNullOrEmpty(helpfile)
        m_agent("HelpContents").Enabled = Not String.IsNullOrEmpty(helpfile)
    End Sub

End Class
