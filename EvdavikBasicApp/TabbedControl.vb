' Wraps a UserControl in a tab page that it fills, copies the control's size and caption, and
' keeps the tab caption in step whenever the control's Text changes.
Partial Public Class TabbedControl
    Inherits TabPage

    Public Sub New(ByVal ctrl As UserControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ctrl.Dock = DockStyle.Fill
        Size = ctrl.Size
        Text = ctrl.Text
        AddHandler ctrl.TextChanged, AddressOf OnControlTextChanged
        Controls.Add(ctrl)

    End Sub

    Protected Sub OnControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Text = DirectCast(sender, Control).Text
    End Sub
End Class
