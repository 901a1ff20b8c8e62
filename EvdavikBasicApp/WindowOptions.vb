' Stores a form's window state, position and size for XML settings. Save reads these values from a
' form and Apply writes them back. Bounds are recorded and restored only in the Normal state, so a
' maximised window keeps its last normal bounds. The public fields are what gets serialised;
' location and size are ignored views over them.
Imports System.Windows.Forms
Imports System.Xml.Serialization

<XmlRoot("Window")> _
Public Class WindowOptions
    Private _wstate As FormWindowState
    Public left As Integer
    Public top As Integer
    Public width As Integer
    Public height As Integer
    Public Const DefaultSettingsName As String = "Window"

    Public Sub New()
        _wstate = FormWindowState.Normal
        ' Apply assigns -1 as a real coordinate; no special meaning is given to it here.
        left = -1
        top = -1
        width = 780
        height = 580
    End Sub
    ''' <summary>
    ''' Skips the defaults, so if the form is not in Normal state, left, top, width and height stay
    ''' 0.
    ''' </summary>
    Public Sub New(ByVal Form As Form)
        Save(Form)
    End Sub

    <XmlIgnore()> _
    Public Property location() As Point
        Get
            Return New Point(left, top)
        End Get
        Set(ByVal Value As Point)
            left = Value.X
            top = Value.Y
        End Set
    End Property

    <XmlIgnore()> _
    Public Property size() As Drawing.Size
        Get
            Return New Drawing.Size(width, height)
        End Get
        Set(ByVal Value As Drawing.Size)
            width = Value.Width
            height = Value.Height
        End Set
    End Property

    Public Property state() As FormWindowState
        Get
            Return _wstate
        End Get
        Set(ByVal value As FormWindowState)
            _wstate = value
        End Set
    End Property

    ''' <summary>
    ''' Saves the current window state.
    ''' </summary>
    ''' <param name="form">The form.</param>
    Public Sub Save(ByVal form As Form)

        state = form.WindowState
        If state = FormWindowState.Normal Then
            location = form.Location
            size = form.Size
        End If
    End Sub
    ''' <summary>
    ''' Applies this window positioning to the given form.
    ''' </summary>
    ''' <param name="form">The form.</param>
    Public Sub Apply(ByVal form As Form)
        ' The state is applied before the bounds; bounds are assigned only when restoring to
        ' Normal.
        form.WindowState = state
        If state = FormWindowState.Normal Then
            form.Location = location
            form.Size = size
        End If
    End Sub
End Class
