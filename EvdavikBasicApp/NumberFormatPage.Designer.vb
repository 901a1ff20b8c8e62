<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberFormatPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LCurrency = New System.Windows.Forms.Label()
        Me.LDecimal = New System.Windows.Forms.Label()
        Me.CurrencyText = New System.Windows.Forms.TextBox()
        Me.Digits = New Evdavik.BaseCtrl.IntBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.LExponent = New System.Windows.Forms.Label()
        Me.ExponentBox = New System.Windows.Forms.ComboBox()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.AutoSize = True
        Me.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutPanel1.ColumnCount = 3
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.Controls.Add(Me.LCurrency, 1, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.LDecimal, 1, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.CurrencyText, 2, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.Digits, 2, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.ListBox1, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.LExponent, 1, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.ExponentBox, 2, 2)
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 4
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(307, 101)
        Me.tableLayoutPanel1.TabIndex = 1
        '
        'LCurrency
        '
        Me.LCurrency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LCurrency.AutoSize = True
        Me.LCurrency.Location = New System.Drawing.Point(103, 3)
        Me.LCurrency.Margin = New System.Windows.Forms.Padding(3)
        Me.LCurrency.Name = "LCurrency"
        Me.LCurrency.Size = New System.Drawing.Size(51, 16)
        Me.LCurrency.TabIndex = 0
        Me.LCurrency.Text = "Währung"
        Me.LCurrency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LDecimal
        '
        Me.LDecimal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LDecimal.AutoSize = True
        Me.LDecimal.Location = New System.Drawing.Point(103, 25)
        Me.LDecimal.Margin = New System.Windows.Forms.Padding(3)
        Me.LDecimal.Name = "LDecimal"
        Me.LDecimal.Size = New System.Drawing.Size(74, 16)
        Me.LDecimal.TabIndex = 1
        Me.LDecimal.Text = "Dezimalstellen"
        Me.LDecimal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrencyText
        '
        Me.CurrencyText.Location = New System.Drawing.Point(183, 1)
        Me.CurrencyText.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.CurrencyText.Name = "CurrencyText"
        Me.CurrencyText.Size = New System.Drawing.Size(54, 20)
        Me.CurrencyText.TabIndex = 2
        Me.CurrencyText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Digits
        '
        Me.Digits.ErrorProvider = Nothing
        Me.Digits.Location = New System.Drawing.Point(183, 23)
        Me.Digits.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Digits.MaxValue = 2147483647
        Me.Digits.MinValue = -2147483648
        Me.Digits.Name = "Digits"
        Me.Digits.Size = New System.Drawing.Size(54, 20)
        Me.Digits.TabIndex = 3
        Me.Digits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(3, 3)
        Me.ListBox1.Name = "ListBox1"
        Me.tableLayoutPanel1.SetRowSpan(Me.ListBox1, 4)
        Me.ListBox1.Size = New System.Drawing.Size(94, 95)
        Me.ListBox1.TabIndex = 8
        '
        'LExponent
        '
        Me.LExponent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LExponent.AutoSize = True
        Me.LExponent.Location = New System.Drawing.Point(103, 47)
        Me.LExponent.Margin = New System.Windows.Forms.Padding(3)
        Me.LExponent.Name = "LExponent"
        Me.LExponent.Size = New System.Drawing.Size(52, 21)
        Me.LExponent.TabIndex = 4
        Me.LExponent.Text = "Exponent"
        Me.LExponent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExponentBox
        '
        Me.ExponentBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExponentBox.FormattingEnabled = True
        Me.ExponentBox.Items.AddRange(New Object() {"ohne", "(T)ausend", "(M)illionen"})
        Me.ExponentBox.Location = New System.Drawing.Point(183, 47)
        Me.ExponentBox.Name = "ExponentBox"
        Me.ExponentBox.Size = New System.Drawing.Size(121, 21)
        Me.ExponentBox.TabIndex = 5
        '
        'NumberFormatPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Name = "NumberFormatPage"
        Me.Size = New System.Drawing.Size(313, 107)
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents LExponent As System.Windows.Forms.Label
    Private WithEvents LCurrency As System.Windows.Forms.Label
    Private WithEvents LDecimal As System.Windows.Forms.Label
    Private WithEvents CurrencyText As System.Windows.Forms.TextBox
    Private WithEvents Digits As BaseCtrl.IntBox
    Private WithEvents ExponentBox As System.Windows.Forms.ComboBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
End Class
