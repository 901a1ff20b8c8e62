Partial Public Class PrintHeaderPage : Inherits System.Windows.Forms.UserControl

    '''<summary>
    ''' Methode zur Bereinigung der verwendeten Ressourcen.
    '''</summary>
    '''<param name="disposing">
    ''' true, wenn verwaltete Ressourcen gelöscht werden sollen, andernfalls false.
    '''</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' OnLoad attached the culture handler to the global event.
            RemoveHandler GlobalRes.Resources.ResourceCultureChanged, AddressOf OnCultureChanged
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents HeaderRight As System.Windows.Forms.TextBox
    Public WithEvents HeaderCenter As System.Windows.Forms.TextBox
    Public WithEvents HeaderLeft As System.Windows.Forms.TextBox
    Public WithEvents FooterRight As System.Windows.Forms.TextBox
    Public WithEvents FooterCenter As System.Windows.Forms.TextBox
    Public WithEvents FooterLeft As System.Windows.Forms.TextBox
    Friend WithEvents Wildcards As System.Windows.Forms.Label
    Friend WithEvents HeaderBox As System.Windows.Forms.GroupBox
    Friend WithEvents Right1 As System.Windows.Forms.Label
    Friend WithEvents Center1 As System.Windows.Forms.Label
    Friend WithEvents Left1 As System.Windows.Forms.Label
    Friend WithEvents FooterBox As System.Windows.Forms.GroupBox
    Friend WithEvents Right2 As System.Windows.Forms.Label
    Friend WithEvents Center2 As System.Windows.Forms.Label
    Friend WithEvents Left2 As System.Windows.Forms.Label
    Friend WithEvents pagenumber As System.Windows.Forms.Label
    Friend WithEvents Time As System.Windows.Forms.Label
    Friend WithEvents LongDate As System.Windows.Forms.Label
    Friend WithEvents ShortDate As System.Windows.Forms.Label
    Friend WithEvents Filename As System.Windows.Forms.Label
    Friend WithEvents Pagecount As System.Windows.Forms.Label
    Friend WithEvents Modified As System.Windows.Forms.Label
    Public WithEvents Company As System.Windows.Forms.Label
    Friend WithEvents ShortWeekday As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LongWeekday As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Modified = New System.Windows.Forms.Label()
        Me.Company = New System.Windows.Forms.Label()
        Me.ShortWeekday = New System.Windows.Forms.Label()
        Me.LongWeekday = New System.Windows.Forms.Label()
        Me.Time = New System.Windows.Forms.Label()
        Me.LongDate = New System.Windows.Forms.Label()
        Me.ShortDate = New System.Windows.Forms.Label()
        Me.Filename = New System.Windows.Forms.Label()
        Me.Pagecount = New System.Windows.Forms.Label()
        Me.pagenumber = New System.Windows.Forms.Label()
        Me.Wildcards = New System.Windows.Forms.Label()
        Me.HeaderBox = New System.Windows.Forms.GroupBox()
        Me.HeaderRight = New System.Windows.Forms.TextBox()
        Me.HeaderCenter = New System.Windows.Forms.TextBox()
        Me.HeaderLeft = New System.Windows.Forms.TextBox()
        Me.Right1 = New System.Windows.Forms.Label()
        Me.Center1 = New System.Windows.Forms.Label()
        Me.Left1 = New System.Windows.Forms.Label()
        Me.FooterBox = New System.Windows.Forms.GroupBox()
        Me.FooterRight = New System.Windows.Forms.TextBox()
        Me.FooterCenter = New System.Windows.Forms.TextBox()
        Me.FooterLeft = New System.Windows.Forms.TextBox()
        Me.Right2 = New System.Windows.Forms.Label()
        Me.Center2 = New System.Windows.Forms.Label()
        Me.Left2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.HeaderBox.SuspendLayout()
        Me.FooterBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Modified
        '
        Me.Modified.AutoSize = True
        Me.Modified.CausesValidation = False
        Me.Modified.Location = New System.Drawing.Point(306, 16)
        Me.Modified.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Modified.Name = "Modified"
        Me.Modified.Size = New System.Drawing.Size(121, 13)
        Me.Modified.TabIndex = 26
        Me.Modified.Text = "&l letzte Änderung (kurz)"
        Me.Modified.UseMnemonic = False
        '
        'Company
        '
        Me.Company.AutoSize = True
        Me.Company.CausesValidation = False
        Me.Company.Location = New System.Drawing.Point(183, 46)
        Me.Company.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Company.Name = "Company"
        Me.Company.Size = New System.Drawing.Size(119, 13)
        Me.Company.TabIndex = 25
        Me.Company.Text = "&U Unternehmensname"
        Me.Company.UseMnemonic = False
        '
        'ShortWeekday
        '
        Me.ShortWeekday.AutoSize = True
        Me.ShortWeekday.CausesValidation = False
        Me.ShortWeekday.Location = New System.Drawing.Point(183, 16)
        Me.ShortWeekday.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.ShortWeekday.Name = "ShortWeekday"
        Me.ShortWeekday.Size = New System.Drawing.Size(106, 13)
        Me.ShortWeekday.TabIndex = 24
        Me.ShortWeekday.Text = "&w Wochentag(kurz)"
        Me.ShortWeekday.UseMnemonic = False
        '
        'LongWeekday
        '
        Me.LongWeekday.AutoSize = True
        Me.LongWeekday.CausesValidation = False
        Me.LongWeekday.Location = New System.Drawing.Point(183, 31)
        Me.LongWeekday.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.LongWeekday.Name = "LongWeekday"
        Me.LongWeekday.Size = New System.Drawing.Size(109, 13)
        Me.LongWeekday.TabIndex = 23
        Me.LongWeekday.Text = "&W Wochentag(lang)"
        Me.LongWeekday.UseMnemonic = False
        '
        'Time
        '
        Me.Time.AutoSize = True
        Me.Time.CausesValidation = False
        Me.Time.Location = New System.Drawing.Point(95, 46)
        Me.Time.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Time.Name = "Time"
        Me.Time.Size = New System.Drawing.Size(77, 13)
        Me.Time.TabIndex = 22
        Me.Time.Text = "&t aktuelle Zeit"
        Me.Time.UseMnemonic = False
        '
        'LongDate
        '
        Me.LongDate.AutoSize = True
        Me.LongDate.CausesValidation = False
        Me.LongDate.Location = New System.Drawing.Point(95, 31)
        Me.LongDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.LongDate.Name = "LongDate"
        Me.LongDate.Size = New System.Drawing.Size(84, 13)
        Me.LongDate.TabIndex = 21
        Me.LongDate.Text = "&D Datum (lang)"
        Me.LongDate.UseMnemonic = False
        '
        'ShortDate
        '
        Me.ShortDate.AutoSize = True
        Me.ShortDate.CausesValidation = False
        Me.ShortDate.Location = New System.Drawing.Point(95, 16)
        Me.ShortDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.ShortDate.Name = "ShortDate"
        Me.ShortDate.Size = New System.Drawing.Size(82, 13)
        Me.ShortDate.TabIndex = 20
        Me.ShortDate.Text = "&d Datum (kurz)"
        Me.ShortDate.UseMnemonic = False
        '
        'Filename
        '
        Me.Filename.AutoSize = True
        Me.Filename.CausesValidation = False
        Me.Filename.Location = New System.Drawing.Point(2, 46)
        Me.Filename.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Filename.Name = "Filename"
        Me.Filename.Size = New System.Drawing.Size(70, 13)
        Me.Filename.TabIndex = 19
        Me.Filename.Text = "&f Dateiname"
        Me.Filename.UseMnemonic = False
        '
        'Pagecount
        '
        Me.Pagecount.AutoSize = True
        Me.Pagecount.CausesValidation = False
        Me.Pagecount.Location = New System.Drawing.Point(2, 31)
        Me.Pagecount.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Pagecount.Name = "Pagecount"
        Me.Pagecount.Size = New System.Drawing.Size(83, 13)
        Me.Pagecount.TabIndex = 18
        Me.Pagecount.Text = "&n Seitenanzahl"
        Me.Pagecount.UseMnemonic = False
        '
        'pagenumber
        '
        Me.pagenumber.AutoSize = True
        Me.pagenumber.CausesValidation = False
        Me.pagenumber.Location = New System.Drawing.Point(2, 16)
        Me.pagenumber.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.pagenumber.Name = "pagenumber"
        Me.pagenumber.Size = New System.Drawing.Size(89, 13)
        Me.pagenumber.TabIndex = 17
        Me.pagenumber.Text = "&p Seitennummer"
        Me.pagenumber.UseMnemonic = False
        '
        'Wildcards
        '
        Me.Wildcards.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Wildcards, 4)
        Me.Wildcards.Location = New System.Drawing.Point(2, 1)
        Me.Wildcards.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Wildcards.Name = "Wildcards"
        Me.Wildcards.Size = New System.Drawing.Size(56, 13)
        Me.Wildcards.TabIndex = 16
        Me.Wildcards.Text = "Platzhalter"
        '
        'HeaderBox
        '
        Me.HeaderBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HeaderBox.Controls.Add(Me.TableLayoutPanel3)
        Me.HeaderBox.Location = New System.Drawing.Point(4, 4)
        Me.HeaderBox.Margin = New System.Windows.Forms.Padding(0)
        Me.HeaderBox.Name = "HeaderBox"
        Me.HeaderBox.Size = New System.Drawing.Size(427, 111)
        Me.HeaderBox.TabIndex = 14
        Me.HeaderBox.TabStop = False
        Me.HeaderBox.Text = "Kopfzeile"
        '
        'HeaderRight
        '
        Me.HeaderRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HeaderRight.Location = New System.Drawing.Point(275, 17)
        Me.HeaderRight.Margin = New System.Windows.Forms.Padding(1)
        Me.HeaderRight.Multiline = True
        Me.HeaderRight.Name = "HeaderRight"
        Me.HeaderRight.Size = New System.Drawing.Size(137, 78)
        Me.HeaderRight.TabIndex = 3
        Me.HeaderRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HeaderCenter
        '
        Me.HeaderCenter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HeaderCenter.Location = New System.Drawing.Point(138, 17)
        Me.HeaderCenter.Margin = New System.Windows.Forms.Padding(1)
        Me.HeaderCenter.Multiline = True
        Me.HeaderCenter.Name = "HeaderCenter"
        Me.HeaderCenter.Size = New System.Drawing.Size(135, 78)
        Me.HeaderCenter.TabIndex = 2
        Me.HeaderCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'HeaderLeft
        '
        Me.HeaderLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HeaderLeft.Location = New System.Drawing.Point(1, 17)
        Me.HeaderLeft.Margin = New System.Windows.Forms.Padding(1)
        Me.HeaderLeft.Multiline = True
        Me.HeaderLeft.Name = "HeaderLeft"
        Me.HeaderLeft.Size = New System.Drawing.Size(135, 78)
        Me.HeaderLeft.TabIndex = 1
        '
        'Right1
        '
        Me.Right1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Right1.Location = New System.Drawing.Point(370, 0)
        Me.Right1.Name = "Right1"
        Me.Right1.Size = New System.Drawing.Size(40, 16)
        Me.Right1.TabIndex = 2
        Me.Right1.Text = "Rechts"
        Me.Right1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Center1
        '
        Me.Center1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Center1.Location = New System.Drawing.Point(140, 0)
        Me.Center1.Name = "Center1"
        Me.Center1.Size = New System.Drawing.Size(131, 16)
        Me.Center1.TabIndex = 1
        Me.Center1.Text = "Mitte"
        Me.Center1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Left1
        '
        Me.Left1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Left1.Location = New System.Drawing.Point(3, 0)
        Me.Left1.Name = "Left1"
        Me.Left1.Size = New System.Drawing.Size(40, 16)
        Me.Left1.TabIndex = 0
        Me.Left1.Text = "Links"
        Me.Left1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FooterBox
        '
        Me.FooterBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FooterBox.Controls.Add(Me.TableLayoutPanel4)
        Me.FooterBox.Location = New System.Drawing.Point(4, 115)
        Me.FooterBox.Margin = New System.Windows.Forms.Padding(0)
        Me.FooterBox.Name = "FooterBox"
        Me.FooterBox.Size = New System.Drawing.Size(427, 111)
        Me.FooterBox.TabIndex = 15
        Me.FooterBox.TabStop = False
        Me.FooterBox.Text = "Fußzeile"
        '
        'FooterRight
        '
        Me.FooterRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FooterRight.Location = New System.Drawing.Point(275, 17)
        Me.FooterRight.Margin = New System.Windows.Forms.Padding(1)
        Me.FooterRight.Multiline = True
        Me.FooterRight.Name = "FooterRight"
        Me.FooterRight.Size = New System.Drawing.Size(137, 74)
        Me.FooterRight.TabIndex = 6
        Me.FooterRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FooterCenter
        '
        Me.FooterCenter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FooterCenter.Location = New System.Drawing.Point(138, 17)
        Me.FooterCenter.Margin = New System.Windows.Forms.Padding(1)
        Me.FooterCenter.Multiline = True
        Me.FooterCenter.Name = "FooterCenter"
        Me.FooterCenter.Size = New System.Drawing.Size(135, 74)
        Me.FooterCenter.TabIndex = 5
        Me.FooterCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FooterLeft
        '
        Me.FooterLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FooterLeft.Location = New System.Drawing.Point(1, 17)
        Me.FooterLeft.Margin = New System.Windows.Forms.Padding(1)
        Me.FooterLeft.Multiline = True
        Me.FooterLeft.Name = "FooterLeft"
        Me.FooterLeft.Size = New System.Drawing.Size(135, 74)
        Me.FooterLeft.TabIndex = 4
        '
        'Right2
        '
        Me.Right2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Right2.Location = New System.Drawing.Point(370, 0)
        Me.Right2.Name = "Right2"
        Me.Right2.Size = New System.Drawing.Size(40, 16)
        Me.Right2.TabIndex = 8
        Me.Right2.Text = "Rechts"
        Me.Right2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Center2
        '
        Me.Center2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Center2.Location = New System.Drawing.Point(140, 0)
        Me.Center2.Name = "Center2"
        Me.Center2.Size = New System.Drawing.Size(131, 16)
        Me.Center2.TabIndex = 7
        Me.Center2.Text = "Mitte"
        Me.Center2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Left2
        '
        Me.Left2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Left2.Location = New System.Drawing.Point(3, 0)
        Me.Left2.Name = "Left2"
        Me.Left2.Size = New System.Drawing.Size(40, 16)
        Me.Left2.TabIndex = 6
        Me.Left2.Text = "Links"
        Me.Left2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.HeaderBox, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FooterBox, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(435, 290)
        Me.TableLayoutPanel1.TabIndex = 27
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.pagenumber, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Wildcards, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Company, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Modified, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LongWeekday, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ShortDate, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Time, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.ShortWeekday, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LongDate, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Pagecount, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Filename, 0, 3)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 226)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(427, 60)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.HeaderRight, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Left1, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.HeaderCenter, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.HeaderLeft, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Right1, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Center1, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(7, 12)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(413, 96)
        Me.TableLayoutPanel3.TabIndex = 28
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.Controls.Add(Me.FooterRight, 2, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Left2, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.FooterCenter, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Center2, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.FooterLeft, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Right2, 2, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(6, 13)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(413, 92)
        Me.TableLayoutPanel4.TabIndex = 29
        '
        'PrintHeaderPage
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "PrintHeaderPage"
        Me.Size = New System.Drawing.Size(439, 293)
        Me.HeaderBox.ResumeLayout(False)
        Me.FooterBox.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
