''' <summary>
''' Die Angaben des Startdialogs: Anwender, Firma und Lizenz-Nummer.
''' </summary>
Public Class Setupoptions
    Public UserName As String
    Public CompanyName As String

    ''' <summary>
    ''' Prüft die Lizenz-Nummer für den Lizenz-Nehmer. Ohne Schlüssel lässt sich keine Nummer
    ''' bestätigen, daher wird keine angenommen.
    ''' </summary>
    Public Function SetID(ByVal licence As String, ByVal s As Something) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Was der Anwendungsstart dem Startdialog für die Lizenzprüfung mitgibt.
''' </summary>
Public Class Something
End Class
