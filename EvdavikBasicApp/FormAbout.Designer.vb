Partial Public Class FormAbout

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OKButton As Evdavik.BaseCtrl.FlatButton
    Public WithEvents Impressum As Evdavik.BaseCtrl.FlatButton


    <Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OKButton = New Evdavik.BaseCtrl.FlatButton()
        Me.Impressum = New Evdavik.BaseCtrl.FlatButton()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.BackColor = System.Drawing.Color.White
        Me.OKButton.data = Nothing
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.OKButton.ForeColor = System.Drawing.Color.Black
        Me.OKButton.Location = New System.Drawing.Point(332, 284)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "Schliessen"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'Impressum
        '
        Me.Impressum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Impressum.BackColor = System.Drawing.Color.White
        Me.Impressum.data = Nothing
        Me.Impressum.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Impressum.ForeColor = System.Drawing.Color.Black
        Me.Impressum.Location = New System.Drawing.Point(332, 252)
        Me.Impressum.Name = "Impressum"
        Me.Impressum.Size = New System.Drawing.Size(75, 23)
        Me.Impressum.TabIndex = 4
        Me.Impressum.Text = "Impressum"
        Me.Impressum.UseVisualStyleBackColor = False
        '
        'FormAbout
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.Impressum)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

End Class
