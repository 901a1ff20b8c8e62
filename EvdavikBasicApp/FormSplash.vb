Partial Public Class FormSplash
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client area takes the logo's size, so the logo fills the splash.
    ''' </summary>
    Public Sub New(ByVal logocontrol As Control)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ClientSize = logocontrol.Size
        Me.Controls.Add(logocontrol)
    End Sub

End Class
