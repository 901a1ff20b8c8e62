''' <summary>
''' Erzeugt, liest und schreibt die Dokumente für den DocumentHandler.
''' </summary>
Public Interface IDocumentStreamer
    Function DoFileNew() As Object
    Function DoFileRead(ByVal str As System.IO.Stream, ByVal file As IBaseStream) As Object
    Sub DoFileWrite(ByVal document As Object, ByVal str As System.IO.Stream, ByVal filename As String)
End Interface
