Imports Evdavik.BaseData

''' <summary>
''' Beschreibt eine Optionsseite, die der OptionsPageManager unter ihrem Namen erzeugt.
''' </summary>
Public MustInherit Class OptionsPageDefinition
    Private m_name As String

    Public Sub New(ByVal name As String)
        m_name = name
    End Sub

    Public ReadOnly Property name() As String
        Get
            Return m_name
        End Get
    End Property

    Public MustOverride Function CreatePage(ByVal form As IFormOptions, ByVal doc As IDocument) As UserControl
End Class
