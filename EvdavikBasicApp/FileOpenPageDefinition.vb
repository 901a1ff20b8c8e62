' Registers the file-handling options page under the key FileOpen and builds a FileOpenPage that
' loads the stored settings, ignoring doc.
Imports Evdavik.BaseData
Imports Evdavik.GlobalRes
Imports System.Windows.Forms
<OptionsPage("FileOpen", "Datei-Einstellungen")> _
Public Class FileOpenPageDefinition
	Inherits OptionsPageDefinition
	Public sub new
		MyBase.New ("FileOpen")
	End sub

	Public overrides Function CreatePage(Form As IFormOptions, doc as IDocument) As UserControl
		Return New FileOpenPage(Form, True)
	End Function
End Class
