''' <summary>
''' Name und Beschreibung einer Optionsseiten-Definition.
''' </summary>
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=False)> _
Public Class OptionsPageAttribute
    Inherits Attribute

    Private m_name As String
    Private m_description As String

    Public Sub New(ByVal name As String, ByVal description As String)
        m_name = name
        m_description = description
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return m_description
        End Get
    End Property
End Class
