''' <summary>
''' Holds shared, application-wide settings and the main window's form and menu strip, so any code
''' can reach them without an instance. Assigning Window or MenuStrip raises the matching shared
''' event, so listeners can react when these are set. Assigning AppName also passes the name on to
''' Evdavik.ErrorHandler.
''' </summary>
Public Class BaseMainWindow

    Private Shared m_AppName As String

    <Evdavik.GlobalRes.ExternalSwitch("Dateinamenserweiterung '.txt'")> _
    Public Shared DefaultExtension As String

    <Evdavik.GlobalRes.ExternalSwitch("Name für neue Datei", Native:=True)> _
    Public Shared DefaultFilename As String

    <Evdavik.GlobalRes.ExternalSwitch("Application Name", Native:=True)> _
    Public Shared Property AppName() As String
        Get
            Return m_AppName
        End Get
        Set(ByVal value As String)
            m_AppName = value
            ' Keeps the error handler's name in step with AppName; writing m_AppName directly
            ' would skip this.
            Evdavik.ErrorHandler.ApplicationName = value
        End Set
    End Property

    Private Shared m_Window As System.Windows.Forms.Form

    Public Shared Property Window() As System.Windows.Forms.Form
        Get
            Return m_Window
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            m_Window = value
            ' Raised on every assignment, including the same form again or Nothing, so handlers
            ' should not assume the value changed.
            RaiseEvent WindowChanged()
        End Set
    End Property

    Public Shared Event WindowChanged()


    Private Shared m_MenuStrip As System.Windows.Forms.MenuStrip
    Public Shared Property MenuStrip() As System.Windows.Forms.MenuStrip
        Get
            Return m_MenuStrip
        End Get
        Set(ByVal value As System.Windows.Forms.MenuStrip)
            m_MenuStrip = value
            RaiseEvent MenuStripChanged()
        End Set
    End Property

    Public Shared Event MenuStripChanged()
End Class
