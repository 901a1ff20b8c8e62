''' <summary>
''' Verschlüsselt die Datei auf Disk
''' </summary>
Public Class EncryptedFileType
	Inherits PlainFileType
	Public Sub New (typename As String, extension as string, bReadonly As boolean)
		MyBase.New(typename, extension, bReadonly)
	End Sub

	''' <summary>
	''' Wraps the NetworkFile built by PlainFileType in an EncryptedNetworkFile;
	''' CompressedEncryptedFileType adds its compression layer on top of this result.
	''' </summary>
	Public Overrides Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As Evdavik.BasicApp.IBaseStream
		Return New EncryptedNetworkFile(MyBase.CreateStream (Filename, OpenReadOnly, mode))
	End Function
End Class
