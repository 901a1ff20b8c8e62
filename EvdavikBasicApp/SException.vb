''' <summary>
''' Bricht den Start der Anwendung ab (Program.Init setzt dann abort).
''' </summary>
Public Class SException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
