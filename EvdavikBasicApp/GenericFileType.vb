''' <summary>
''' Rohdateien mit beliebiger Endung
''' </summary>
Public Class GenericFileType
	Inherits PlainFileType

	Public Sub New ()
		' Keeps the plain CreateStream, so a file with any extension opens as a raw file.
		MyBase.New(GlobalRes.Localized.Strings("AllFiles"),".*",false)
	End Sub

End Class
