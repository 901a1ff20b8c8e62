''' <summary>
''' Kompriminiert die Datei auf Disk mit SharpZipLib
''' </summary>
Public Class CompressedFileType
	Inherits PlainFileType
	Public Sub New (typename As String, extension as string, bReadonly As boolean)
		MyBase.New(typename, extension, bReadonly)
	End Sub
	''' <summary>
	''' Wraps the NetworkFile from PlainFileType directly in a CompressedNetworkFile, so no
	''' encryption layer sits between compression and the file.
	''' </summary>
	Public Overrides Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As Evdavik.BasicApp.IBaseStream
		Return New CompressedNetworkFile(MyBase.CreateStream (Filename, OpenReadOnly, mode))
	End Function

End Class
