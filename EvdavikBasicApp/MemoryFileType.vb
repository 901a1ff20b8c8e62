''' <summary>
''' Dateityp ohne Datei; das Erzeugen eines Streams wird nicht unterstützt.
''' </summary>
Public Class MemoryFileType
	Inherits PlainFileType

	Public Sub New ()
		' ".*" already has its dot, giving the filter "(*.*)|*.*".
		MyBase.New(GlobalRes.Localized.Strings("AllFiles"),".*",false)
	End Sub

	Public Overrides Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As IBaseStream
		' No file backs this type, so opening a stream always throws.
		Throw New NotSupportedException()
	End Function
End Class
