' XML-serialisable toolbar settings that apply themselves to a bound ToolBar. Before initialize is
' called, the setters only store values. initialize binds the toolbar, both image lists and the
' button captions, then re-runs each setter so stored or deserialised values take effect.
Imports System.Windows.Forms
Imports System.Xml.Serialization

<XmlRoot("Toolbar")> _
Public Class ToolbarOptions
    Private toolbar As ToolBar
    Private smallicons As ImageList
    Private largeicons As ImageList
    Private items As String()

    Public Const DefaultSettingsName As String = "Toolbar"

    ''' <summary>
    ''' The field starts at -1, so this sets the default of text underneath.
    ''' </summary>
    Public Sub New()
        ' Init with default settings
        TextAlign = 2
    End Sub

    Public Sub initialize(ByVal toolbar As ToolBar, ByVal smallicons As ImageList, ByVal largeicons As ImageList, ByVal items As String())
        Me.toolbar = toolbar
        Me.smallicons = smallicons
        Me.largeicons = largeicons
        Me.items = items

        ' Reassigning each property pushes the stored value onto the newly bound toolbar.
        Visible = _visible
        UseLargeIcons = _largeicons
        TextAlign = _textalign
    End Sub

    Private _visible As Boolean = True
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
            If Not toolbar Is Nothing Then toolbar.Visible = Value
        End Set
    End Property

    Private _largeicons As Boolean = False
    Public Property UseLargeIcons() As Boolean
        Get
            Return _largeicons
        End Get
        Set(ByVal value As Boolean)
            _largeicons = value
            If toolbar Is Nothing Then Exit Property

            If value Then
                toolbar.ImageList = largeicons
            Else
                toolbar.ImageList = smallicons
            End If
            toolbar.PerformLayout()
        End Set
    End Property

    ''' <summary>
    ''' The getter clamps this to at least 0, so -1 reads as "no text".
    ''' </summary>
    Private _textalign As Integer = -1
    ' 0 - no text, tooltips only
    ' 1 - text on right
    ' 2 - text underneath
    Public Property TextAlign() As Integer
        Get
            Return Math.Max(0, _textalign)
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values fall back to 0; for example, 5 hides the text.
            If value > 2 Or value < 0 Then value = 0
            If Not toolbar Is Nothing Then
                If value = 2 Then
                    toolbar.TextAlign = ToolBarTextAlign.Underneath
                Else
                    toolbar.TextAlign = ToolBarTextAlign.Right
                End If
                If value = 0 Then
                    ' no text
                    For Each tb As ToolBarButton In toolbar.Buttons
                        ' Only buttons with an image lose their caption; buttons without one keep
                        ' their text.
                        If tb.ImageIndex >= 0 Then tb.Text = String.Empty
                    Next
                    toolbar.TextAlign = ToolBarTextAlign.Underneath
                    toolbar.ShowToolTips = True
                Else
                    For Each tb As ToolBarButton In toolbar.Buttons
                        ' items is indexed by ImageIndex, so a button with ImageIndex 3 gets
                        ' items(3); items needs an entry for every image index in use.
                        If tb.ImageIndex >= 0 Then tb.Text = items(tb.ImageIndex)
                    Next
                    toolbar.ShowToolTips = False
                    If value = 1 Then
                        toolbar.TextAlign = ToolBarTextAlign.Right
                    Else
                        toolbar.TextAlign = ToolBarTextAlign.Underneath
                    End If
                End If
            End If
            _textalign = value
        End Set
    End Property
End Class
