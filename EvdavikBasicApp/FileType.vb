Imports Evdavik.BaseData

''' <summary>
''' Abstrakte Klasse zum Erzeugen von Filestreams basierend auf Dateinamen und einem Bit, ob geschrieben werden soll.
''' </summary>
''' <remarks>Properties: IsReadOnly, TypeName, Extension, FilterString - enthält String für Openfiledialog usw.</remarks>
Public MustInherit class FileType
	Implements IFileType

	Protected m_Extension as String
	Public ReadOnly Property Extension() As String Implements IFileType.Extension
		Get
			Return m_Extension
		End Get
	End Property
    Protected m_TypeName As String
    Public ReadOnly Property TypeName() As String Implements IFileType.TypeName
        Get
            Return m_TypeName
        End Get
    End Property
	Public ReadOnly Property FilterString() As String
		Get
			' For example, name "Text" with extension ".txt" gives "Text (*.txt)|*.txt", the
			' description|pattern pair that file dialogs expect.
			Return String.Format("{0} (*{1})|*{1}", m_TypeName, m_Extension)
		End Get
	End Property

	Protected m_bReadonly as Boolean
	Public ReadOnly Property IsReadOnly() As Boolean Implements IFileType.IsReadOnly
		Get
			Return m_bReadonly
		End Get
	End Property

	public Sub New (typename As String, extension as string, bReadonly As boolean)
		' A dot is added only when missing, so "txt" and ".txt" both give ".txt". Nothing
		' stays Nothing, and an empty string becomes ".".
		If extension IsNot Nothing AndAlso extension.IndexOf("."c) <> 0 Then
			extension = "." + extension
		End If
		m_TypeName = typename
		m_Extension = extension
		m_bReadonly = bReadonly
	End Sub

	Public MustOverride Overloads Function CreateStream (Filename As String, OpenReadOnly As Boolean, mode As System.IO.FileMode) As IBaseStream	'overloads

End Class
