' Options page for toolbar settings. The captions and alignment choices come from localized
' strings. Setting TBO loads the controls from a ToolbarOptions, and the form's ApplyClicked
' writes them back, so TBO must be set before Apply has any effect.
Imports Evdavik.GlobalRes
Imports Evdavik.BaseData

Public Class ToolPage
    Protected tboptions As ToolbarOptions

    Public Sub New(ByVal form As IFormOptions)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim ls As LocalizedStrings = Localized.Strings

        ShowToolbar.Text = ls("TP.Toolbar")
        LargeIcons.Text = ls("TP.BigIcons")
        GroupBox1.Text = ls("TP.Description")
        ' The order of these items matches the TextAlign values 0, 1 and 2, so the selected index
        ' is stored directly.
        ToolbarTextAlign.Items.AddRange(New Object() {ls("TP.Description0"), ls("TP.Description1"), _
        ls("TP.Description2")})
        Text = ls("TP.Caption")

        AddHandler form.ApplyClicked, AddressOf OnApply

    End Sub

    ''' <summary>
    ''' bOK is not used; the same values are written whichever way the dialog is applied.
    ''' </summary>
    Public Sub OnApply(ByVal bOK As Boolean)
        If Not tboptions Is Nothing Then
            tboptions.Visible = ShowToolbar.Checked
            tboptions.UseLargeIcons = LargeIcons.Checked
            tboptions.TextAlign = ToolbarTextAlign.SelectedIndex
        End If
    End Sub

    Public Property TBO() As ToolbarOptions
        Get
            Return tboptions
        End Get
        Set(ByVal value As ToolbarOptions)
            tboptions = value
            If Not value Is Nothing Then
                ShowToolbar.Checked = tboptions.Visible
                LargeIcons.Checked = tboptions.UseLargeIcons
                ToolbarTextAlign.SelectedIndex = tboptions.TextAlign
            End If
        End Set
    End Property
End Class
