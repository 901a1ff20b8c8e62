Partial Public Class FormProgressStartup

   'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
   Friend WithEvents LabelStep As System.Windows.Forms.Label

   'Wird vom Windows Form-Designer benötigt.
   Private components As System.ComponentModel.IContainer

   'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
   'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
   'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.Cancel = New System.Windows.Forms.Button
      Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
      Me.LabelStep = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'Cancel
      '
      Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.Cancel.Location = New System.Drawing.Point(354, 356)
      Me.Cancel.Name = "Cancel"
      Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Cancel.Size = New System.Drawing.Size(75, 23)
      Me.Cancel.TabIndex = 4
      Me.Cancel.Text = "Abbrechen"
      '
      'ProgressBar1
      '
      Me.ProgressBar1.Location = New System.Drawing.Point(12, 356)
      Me.ProgressBar1.Name = "ProgressBar1"
      Me.ProgressBar1.Size = New System.Drawing.Size(184, 23)
      Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
      Me.ProgressBar1.TabIndex = 5
      '
      'LabelStep
      '
      Me.LabelStep.Location = New System.Drawing.Point(203, 356)
      Me.LabelStep.Name = "LabelStep"
      Me.LabelStep.Size = New System.Drawing.Size(145, 28)
      Me.LabelStep.TabIndex = 6
      Me.LabelStep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'FormProgressStartup
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(438, 393)
      Me.ControlBox = False
      Me.Controls.Add(Me.LabelStep)
      Me.Controls.Add(Me.ProgressBar1)
      Me.Controls.Add(Me.Cancel)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.Name = "FormProgressStartup"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.ResumeLayout(False)

   End Sub

   Public WithEvents Cancel As System.Windows.Forms.Button
End Class
