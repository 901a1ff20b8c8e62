''' <summary>
''' Name und Beschreibung einer Optionsseiten-Definition.
''' </summary>
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=False)> _
Public Class OptionsPageAttribute
    Inherits Attribute

    Public Sub New(ByVal name As String, ByVal description As String)
    End Sub
End Class
