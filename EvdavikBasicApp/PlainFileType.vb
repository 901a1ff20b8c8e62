''' <summary>
''' Nur Lesen und Schreiben der Rohdateien
''' </summary>
Public Class PlainFileType
	Inherits FileType
	Public Sub New (typename As String, extension As String, bReadonly As Boolean)
		MyBase.New(typename, extension, bReadonly)
	End Sub

	''' <summary>
	''' Base of the stream chain: the encrypted and compressed types call this method and wrap the
	''' NetworkFile it returns.
	''' </summary>
	Public Overrides Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As Evdavik.BasicApp.IBaseStream
		Return New NetworkFile(Filename, OpenReadOnly, mode)
	End Function
End Class
