' Registers the toolbar settings page under the name "ToolPage" and builds a ToolPage bound to the
' dialog; the document argument is not used.
Imports Evdavik.GlobalRes
Imports Evdavik.BaseData

<OptionsPage("ToolPage", "Werkzeugleiste-Einstellungen")> _
Public Class ToolPageDefinition
    Inherits OptionsPageDefinition

    Public Sub New()
        MyBase.New("ToolPage")
    End Sub

    Public Overrides Function CreatePage(ByVal form As BaseData.IFormOptions, ByVal doc As BaseData.IDocument) As System.Windows.Forms.UserControl
        Return New ToolPage(form)
    End Function

End Class
