''' <summary>
''' Was der DocumentHandler vom Hauptfenster der Anwendung braucht.
''' </summary>
Public Interface IMainWindow
    Property AppName() As String
    Sub BeginWaitCursor()
    Sub EndWaitCursor()
    Sub HideSplash()
End Interface
