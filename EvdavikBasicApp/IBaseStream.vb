''' <summary>
''' Eine Datei, die der DocumentHandler öffnet, schreibt und bei lockfile offen hält.
''' </summary>
Public Interface IBaseStream
    ReadOnly Property FileName() As String
    Sub ClearFileName()
    Function CanSave() As Boolean
    Function CanWrite() As Boolean
    Function Open(ByVal ForWriting As Boolean) As System.IO.Stream
    Sub Close(ByVal bPhysical As Boolean)
    Sub CutLength()
End Interface
