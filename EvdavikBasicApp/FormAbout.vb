' Shows an about box whose whole content is a caller-supplied logo control: the form takes the
' logo's size as its client size, adds the logo, and then sets the captions of the close and
' impressum controls from localized strings. A click on the impressum control is not handled here
' but is raised as an event for the host.
Imports System.Windows.Forms
Imports Evdavik.BaseCtrl
Imports Evdavik.GlobalRes

Partial Public Class FormAbout
	Inherits Form

	Public Sub New(ByVal logocontrol As Control)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ClientSize = logocontrol.Size
        Me.Controls.Add(logocontrol)
        Dim lcs As LocalizedStrings = Localized.Strings
        OKButton.Text = lcs("About.Close")
        Impressum.Text = lcs("About.Impressum")

    End Sub

    Protected HasHandler As Boolean = False

	Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
		Me.Close()
	End Sub

    Public Delegate Sub ImpressumClickHandler(ByVal sender As Form)

    Public Event ImpressumClick As ImpressumClickHandler
    Private Sub Impressum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Impressum.Click
        ' Passes the form itself as sender, so a handler can open further windows owned by this
        ' about box.
        RaiseEvent ImpressumClick(Me)
    End Sub

    Protected Overloads Sub OnBeforeLabelEdit(ByVal e As NodeLabelEditEventArgs)
    End Sub

    Private Sub FormAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
