Imports Evdavik.GlobalRes
Partial Public Class FormProgressStartup
   Inherits System.Windows.Forms.Form


   ''' <summary>
   ''' Adds an 8 pixel margin on each side and 70 pixels below the logo for the progress row.
   ''' </summary>
   Public Sub New(ByVal logo As Control)
      MyBase.New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      Me.ClientSize = New System.Drawing.Size(logo.Width + 16, logo.Height + 70)
      logo.Location = New System.Drawing.Point(8, 8)
      Me.Controls.Add(logo)
      With Localized.Strings
         Cancel.Text = .Item("Cancel")
      End With
      ProgressBar1.Style = ProgressBarStyle.Continuous
   End Sub

   Public Sub SetProgress(ByVal percent As Double, ByVal label As String)
      ' percent is a fraction: 0.5 gives 50. Results outside the bar's 0 to 100 range throw.
      ProgressBar1.Value = Math.Round(percent * 100)
      LabelStep.Text = label
   End Sub

End Class
