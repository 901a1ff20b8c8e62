''' <summary>
''' Komprimiert und Verschlüsselt die Datei
''' </summary>
Public Class CompressedEncryptedFileType
	Inherits EncryptedFileType
	Public Sub New (typename As String, extension as string, bReadonly As boolean)
		MyBase.New(typename, extension, bReadonly)
	End Sub
	''' <summary>
	''' The stream chain is CompressedNetworkFile over EncryptedNetworkFile over NetworkFile, so
	''' both layers stand between the caller and the file.
	''' </summary>
	Public Overrides Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As Evdavik.BasicApp.IBaseStream
		Return New CompressedNetworkFile(MyBase.CreateStream (Filename, OpenReadOnly, mode))
	End Function
End Class
