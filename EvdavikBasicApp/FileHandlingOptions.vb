' Holds the file-handling settings stored under "FileHandling", plus a Windows Forms timer that
' raises FileAutoSave every AutoSave minutes.
Imports System.Windows.Forms

<System.Xml.Serialization.XmlRoot("FileHandling")> _
Public Class FileHandlingOptions
    Public Const DefaultSettingsName As String = "FileHandling"
    Dim WithEvents autosavetimer As Timer
    Public Sub New()
        autosavetimer = New Timer
        If AutoSave > 0 Then
            autosavetimer.Interval = AutoSave * (60000)
            autosavetimer.Start()
        End If
    End Sub
    Dim _autosavetime As Integer
    ''' <summary>
    ''' Minutes between autosaves; setting it restarts the timer, so 5 gives an interval of 300000
    ''' ms, and 0 or less leaves it stopped.
    ''' </summary>
    Public Property AutoSave() As Integer
        Get
            Return _autosavetime
        End Get
        Set(ByVal value As Integer)
            autosavetimer.Stop()
            _autosavetime = value
            If value > 0 Then
                autosavetimer.Interval = _autosavetime * 60000
                autosavetimer.Start()
            End If
        End Set
    End Property
    Public Event FileAutoSave()
    ''' <summary>
    ''' Runs on the UI thread, so DocumentHandler's autosave happens there.
    ''' </summary>
    Private Sub autosavetimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles autosavetimer.Tick
        RaiseEvent FileAutoSave()
    End Sub
    Public ReOpenOnStart As Boolean
    Public SaveOnExit As Boolean
    Public SaveComputedValues As Boolean = True
    Public SaveSimResults As Boolean = True
    Public LockFile As Boolean = False
    Public DefaultPath As String
End Class
