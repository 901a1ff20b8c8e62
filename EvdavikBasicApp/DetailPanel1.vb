' Hosts a form page under an optional heading control inside a table layout, and swaps the page
' whenever the current FormNode changes. Setting current deactivates the old node. It replaces the
' displayed control only when the new node brings a different one, and activates the new node
' last. On a help request, the code walks down to the focused control, then up through its parents
' to find a help file from an IHelpPage or from HelpAttribute entries. PaintToGraphic renders the
' panel and each of its child controls into a given Graphics.
Imports Evdavik.BaseCtrl

Public Class DetailPanel1
    Private usefullscreen As Boolean = True
    Private formheading As Control

    Public Sub New(ByVal formheading As Control)
        MyBase.New()
        InitializeComponent()
        Me.formheading = formheading
        ' A Nothing heading is allowed, and then only page controls go into the table. The heading
        ' is added here, before any page, so it comes first in the table's control order.
        If Not (formheading Is Nothing) Then
            formheading.Margin = Padding.Empty
            ' Anchored left, right and top, so it stretches across the width but keeps its own
            ' height.
            formheading.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
            TableLayoutPanel1.Controls.Add(formheading)
        End If
        ' Double buffering reduces flicker while page controls are removed and added.
        Me.DoubleBuffered = True
    End Sub
    Private m_currentnode As Evdavik.Nodes.FormNode
    Private m_currentcontrol As Control
    Public Property current() As Evdavik.Nodes.FormNode
        Get
            Return m_currentnode
        End Get
        Set(ByVal value As Evdavik.Nodes.FormNode)
            ' The old node is deactivated before the swap and the new one is activated after it.
            ' Setting the same node again therefore runs Deactivate and then Activate on it.
            If Not (m_currentnode Is Nothing) Then
                m_currentnode.Deactivate()
            End If
            m_currentnode = value
            ' The control is exchanged when there is no new node or when its control differs from
            ' the one shown. A node returning the same control instance leaves the table
            ' untouched.
            If (m_currentnode Is Nothing) OrElse Not (m_currentnode.control() Is m_currentcontrol) Then
                Try
                    ' Layout is held for the whole remove-and-add. It is released in Finally
                    ' without forcing an immediate layout pass, even after an error.
                    SuspendLayout()
                    If Not (m_currentcontrol Is Nothing) Then
                        TableLayoutPanel1.Controls.Remove(m_currentcontrol)
                        m_currentcontrol = Nothing
                    End If
                    If Not IsNothing(m_currentnode) AndAlso Not IsNothing(m_currentnode.control()) Then
                        Dim c As Control = m_currentnode.control()
                        c.SuspendLayout()
                        ' Anchored on all sides with no margin and no docking, so the table cell
                        ' decides the page's size and position.
                        c.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
                        c.Margin = Padding.Empty
                        c.TabIndex = 0
                        c.Location = New System.Drawing.Point(0, 0)
                        c.Dock = DockStyle.None
                        m_currentcontrol = c
                        c.ResumeLayout(True)
                        TableLayoutPanel1.Controls.Add(c)
                    End If
                Catch ex As Exception
                    ' Errors are reported and swallowed, so the new node is still activated below
                    ' even if its control could not be shown.
                    Evdavik.ErrorHandler.ReportError(ex)
                Finally
                    ResumeLayout(False)
                End Try
            End If

            If Not (m_currentnode Is Nothing) Then
                m_currentnode.Activate()
            End If
        End Set
    End Property

    Public Sub SetFullScreen(ByVal fullscreen As Boolean)
        usefullscreen = fullscreen
    End Sub
    Private Sub DetailPanel_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' Suchen, welches Control den Fokus hat:
        Dim currentcontrol As Control = Me
        Dim focusedcontrol As Control
        Dim helpfile As String
        ' Descends from the panel along the children that contain focus, until reaching the child
        ' that has the focus itself.
        Do While currentcontrol.ContainsFocus
            For Each c As Control In currentcontrol.Controls
                If c.ContainsFocus Then
                    If c.Focused Then
                        focusedcontrol = c
                        GoTo erfolg
                    Else
                        currentcontrol = c
                        Continue Do
                    End If
                End If
            Next
            ' No child holds the focus (the panel itself has it): no control to ask for help.
            Exit Do
        Loop
erfolg:
        If IsNothing(focusedcontrol) Then Exit Sub

        currentcontrol = focusedcontrol
        Dim helpattributes As Object() = New Object() {}
        ' Walks up from the focused control through its parents. It stops at the first level that
        ' carries HelpAttribute entries, or that is an IHelpPage yielding a help file name.
        Do While Not (currentcontrol Is Nothing) And helpattributes.Length = 0 And helpfile = ""
            ' focusedcontrol stays the control with focus; the attributes name it.
            helpattributes = currentcontrol.GetType().GetCustomAttributes(GetType(Evdavik.BaseCtrl.HelpAttribute), False)
            If TypeOf (currentcontrol) Is IHelpPage Then
                helpfile = CType(currentcontrol, IHelpPage)(String.Empty)
            End If
            currentcontrol = currentcontrol.Parent
        Loop

        ' Wenn bisher erfolglos, in den Hilfe-Attributen nach der Hilfedatei für das Fokuscontrol suchen:
        If helpfile = "" Then
            If helpattributes.Length > 0 Then
                Dim h As Object
                Dim defaulthelp As String = Nothing
                For Each h In helpattributes
                    ' An attribute naming the focused control wins at once, and one with an empty
                    ' control name serves as the fallback, the last such one in the list. Example:
                    ' entries ("txtName", a.htm) and ("", b.htm) give a.htm when txtName has focus
                    ' and b.htm for any other control.
                    If CType(h, Evdavik.BaseCtrl.HelpAttribute).control = focusedcontrol.Name Then
                        helpfile = CType(h, Evdavik.BaseCtrl.HelpAttribute).url
                        Exit For
                    ElseIf CType(h, Evdavik.BaseCtrl.HelpAttribute).control = "" Then
                        defaulthelp = CType(h, Evdavik.BaseCtrl.HelpAttribute).url
                    End If
                Next h
                If helpfile = "" Then
                    helpfile = defaulthelp
                End If
            End If
        End If
        ' The help file found goes to the program's context help, and the event is marked handled
        ' so it is not processed further.
        NavBase.Program.Instance.Help.ContextHelp(helpfile)
        hlpevent.Handled = True
    End Sub

    Public Sub PaintToGraphic(ByVal g As System.Drawing.Graphics, ByVal clipRect As Rectangle)
        Dim e As New System.Windows.Forms.PaintEventArgs(g, clipRect)
        ' The panel's own background and surface are painted first, so the children drawn below
        ' land on top.
        Me.OnPaintBackground(e)
        Me.OnPaint(e)
        ' Each child is drawn once at its place, with the controls inside it (heading and page).
        For Each c As Control In Me.Controls
            ' Sizes are clamped to at least 1, so a zero-sized child does not make the Bitmap
            ' constructor throw. Each bitmap is disposed after drawing.
            Using bmp As New Bitmap(Math.Max(1, c.Width), Math.Max(1, c.Height))
                PrintManager.Zeichne(c, bmp, Point.Empty)
                g.DrawImage(bmp, c.Location)
            End Using
        Next
    End Sub
End Class
