Imports Evdavik.BasicApp
Namespace Global.NavBase.forms
    Partial Class Heading
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents HomeBox As System.Windows.Forms.PictureBox

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        Friend WithEvents Strip As Evdavik.BasicApp.HeaderStrip

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.hinweistext = New System.Windows.Forms.Label()
            Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
            Me.Strip = New Evdavik.BasicApp.HeaderStrip()
            Me.HomeBox = New System.Windows.Forms.PictureBox()
            Me.PathControl1 = New Evdavik.BasicApp.PathControl()
            Me.TableLayoutPanel1.SuspendLayout()
            CType(Me.HomeBox, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'hinweistext
            '
            Me.hinweistext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.hinweistext.AutoSize = True
            Me.hinweistext.BackColor = System.Drawing.Color.Lavender
            Me.hinweistext.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.hinweistext.Location = New System.Drawing.Point(105, 65)
            Me.hinweistext.Margin = New System.Windows.Forms.Padding(5)
            Me.hinweistext.Name = "hinweistext"
            Me.hinweistext.Size = New System.Drawing.Size(240, 15)
            Me.hinweistext.TabIndex = 9
            Me.hinweistext.UseMnemonic = False
            '
            'TableLayoutPanel1
            '
            Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TableLayoutPanel1.AutoSize = True
            Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
            Me.TableLayoutPanel1.ColumnCount = 2
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.TableLayoutPanel1.Controls.Add(Me.hinweistext, 1, 2)
            Me.TableLayoutPanel1.Controls.Add(Me.Strip, 1, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.HomeBox, 0, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.PathControl1, 1, 0)
            Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
            Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
            Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
            Me.TableLayoutPanel1.RowCount = 3
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.Size = New System.Drawing.Size(350, 85)
            Me.TableLayoutPanel1.TabIndex = 10
            '
            'Strip
            '
            Me.Strip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Strip.BackColor = System.Drawing.SystemColors.Info
            Me.Strip.Location = New System.Drawing.Point(100, 20)
            Me.Strip.Margin = New System.Windows.Forms.Padding(0)
            Me.Strip.MinimumSize = New System.Drawing.Size(40, 40)
            Me.Strip.Name = "Strip"
            Me.Strip.Size = New System.Drawing.Size(250, 40)
            Me.Strip.TabIndex = 10
            '
            'HomeBox
            '
            Me.HomeBox.Location = New System.Drawing.Point(0, 20)
            Me.HomeBox.Margin = New System.Windows.Forms.Padding(0)
            Me.HomeBox.Name = "HomeBox"
            Me.TableLayoutPanel1.SetRowSpan(Me.HomeBox, 2)
            Me.HomeBox.Size = New System.Drawing.Size(100, 65)
            Me.HomeBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me.HomeBox.TabIndex = 0
            Me.HomeBox.TabStop = False
            '
            'PathControl1
            '
            Me.PathControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.PathControl1.Location = New System.Drawing.Point(100, 0)
            Me.PathControl1.Margin = New System.Windows.Forms.Padding(0)
            Me.PathControl1.Name = "PathControl1"
            Me.PathControl1.Padding = New System.Windows.Forms.Padding(3)
            Me.PathControl1.Size = New System.Drawing.Size(250, 20)
            Me.PathControl1.TabIndex = 11
            '
            'Heading
            '
            Me.AutoSize = True
            Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.Controls.Add(Me.TableLayoutPanel1)
            Me.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.Name = "Heading"
            Me.Size = New System.Drawing.Size(350, 85)
            Me.TableLayoutPanel1.ResumeLayout(False)
            Me.TableLayoutPanel1.PerformLayout()
            CType(Me.HomeBox, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents hinweistext As System.Windows.Forms.Label
        Friend WithEvents PathControl1 As Evdavik.BasicApp.PathControl
    End Class
End Namespace
