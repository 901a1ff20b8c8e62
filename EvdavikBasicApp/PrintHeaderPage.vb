' A user control edits a print header and footer, each with left, center and right text. Captions
' are localized when the control loads and again whenever the resource culture changes. Setting po
' copies a HeaderFooter into the six text boxes. When the options form raises ApplyClicked,
' OnApply writes the boxes back into that same object, so po must be set before Apply is clicked.
Imports Evdavik.GlobalRes
Imports Evdavik.BaseData
Imports Evdavik.Render
Partial Public Class PrintHeaderPage : Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Edited in place, so the caller sees the changes through the reference it passed to po.
    ''' </summary>
    Protected headerfooter As HeaderFooter
    Sub New(ByVal form As FormOptions)
        MyBase.New()
        InitializeComponent()
        ' The Apply handler is attached at construction and ignores bOK, so the fields are copied
        ' back on every Apply.
        AddHandler form.ApplyClicked, AddressOf OnApply
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        AddHandler Resources.ResourceCultureChanged, AddressOf OnCultureChanged
        ' The immediate call fills the captions on first load, and the handler keeps them current
        ' after a culture switch.
        OnCultureChanged()
    End Sub
    Protected Sub OnCultureChanged()
        Dim loc As LocalizedStrings = Localized.Strings
        Text = loc.Item("Print.Caption")
        Left1.Text = loc.Item("Print.Left")
        Left2.Text = loc.Item("Print.Left")
        Center1.Text = loc.Item("Print.Center")
        Center2.Text = loc.Item("Print.Center")
        Right1.Text = loc.Item("Print.Right")
        Right2.Text = loc.Item("Print.Right")
        HeaderBox.Text = loc.Item("Print.Header")
        FooterBox.Text = loc.Item("Print.Footer")
        Wildcards.Text = loc.Item("Print.Wildcard")
        ' Each wildcard code such as "&p" stays untranslated in front of its localized
        ' description, so users see the exact code to type.
        pagenumber.Text = "&p " + loc.Item("Print.Pagenumber")
        Pagecount.Text = "&n " + loc.Item("Print.Pagecount")
        Filename.Text = "&f " + loc.Item("Print.Filename")
        ShortDate.Text = "&d " + loc.Item("Print.ShortDate")
        LongDate.Text = "&D " + loc.Item("Print.LongDate")
        Time.Text = "&t " + loc.Item("Print.Time")
        ShortWeekday.Text = "&w " + loc.Item("Print.ShortWeekday")
        LongWeekday.Text = "&W " + loc.Item("Print.LongWeekday")
        Company.Text = "&U " + loc.Item("Print.Company")
        Modified.Text = "&l " + loc.Item("Print.Modified")
    End Sub

    ''' <summary>
    ''' Array index 0, 1 and 2 map to left, center and right.
    ''' </summary>
    Public Sub OnApply(ByVal bOK As Boolean)
        headerfooter.header(0) = HeaderLeft.Text
        headerfooter.header(1) = HeaderCenter.Text
        headerfooter.header(2) = HeaderRight.Text
        headerfooter.footer(0) = FooterLeft.Text
        headerfooter.footer(1) = FooterCenter.Text
        headerfooter.footer(2) = FooterRight.Text
    End Sub
    Public Property po() As HeaderFooter
        Get
            Return headerfooter
        End Get
        Set(ByVal Value As HeaderFooter)
            headerfooter = Value
            ' A null value is replaced by a new HeaderFooter, so the getter then returns that new
            ' object instead of Nothing.
            If headerfooter Is Nothing Then headerfooter = New HeaderFooter()

            HeaderLeft.Text = headerfooter.header(0)
            HeaderCenter.Text = headerfooter.header(1)
            HeaderRight.Text = headerfooter.header(2)
            FooterLeft.Text = headerfooter.footer(0)
            FooterCenter.Text = headerfooter.footer(1)
            FooterRight.Text = headerfooter.footer(2)
        End Set
    End Property

End Class
