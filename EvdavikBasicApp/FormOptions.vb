' Hosts option pages in tabs and leaves applying settings to whoever handles its events. OK raises
' ApplyClicked(True) and closes with an OK result, Apply raises ApplyClicked(False) and stays
' open, and Cancel closes without raising it. The last selected tab is kept in a shared field so
' the next instance reopens on it, and captions are localized on load.
Imports System.Windows.Forms
Imports Evdavik.BaseData
Imports Evdavik.GlobalRes

Partial Public Class FormOptions
    Inherits System.Windows.Forms.Form
    Implements IFormOptions

    Public Event ApplyClicked(ByVal ok As Boolean) Implements IFormOptions.ApplyClicked
    Public Event HelpClicked(ByVal tabpage As TabPage) Implements IFormOptions.HelpClicked
    Public Event LoadCulture() Implements IFormOptions.LoadCulture

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        TabControl1.SelectedIndex = recentpage
    End Sub

    ''' <summary>
    ''' Shared, so it outlives each dialog: written by OK and Cancel, read by the constructor. For
    ''' example, closing on tab 2 makes the next FormOptions open on tab 2.
    ''' </summary>
    Private Shared recentpage As Integer = 0

    Private Sub Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply.Click
        RaiseEvent ApplyClicked(False)
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        RaiseEvent ApplyClicked(True)
        recentpage = TabControl1.SelectedIndex
        ' Setting DialogResult closes a form shown with ShowDialog, so ApplyClicked handlers run
        ' before the dialog closes.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        'dont rise apply click event
        recentpage = TabControl1.SelectedIndex
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        RaiseEvent HelpClicked(TabControl1.SelectedTab)
    End Sub

    Private ReadOnly Property IFormOptionsDesignMode() As Boolean Implements IFormOptions.DesignMode
        Get
            Return Me.DesignMode
        End Get
    End Property

    Public ReadOnly Property ApplyButton() As System.Windows.Forms.Button Implements IFormOptions.ApplyButton
        Get
            Return Me.Apply
        End Get
    End Property

    Public ReadOnly Property OKButton() As System.Windows.Forms.Button Implements IFormOptions.OKButton
        Get
            Return Me.OK
        End Get
    End Property

    Public ReadOnly Property HelpButton() As System.Windows.Forms.Button Implements IFormOptions.HelpButton
        Get
            Return Me.Help
        End Get
    End Property


    Public Sub AddPage(ByVal page As System.Windows.Forms.UserControl)
        TabControl1.TabPages.Add(New TabbedControl(page))
    End Sub

    Private Sub OnCultureChanged()
        Dim lcs As LocalizedStrings = Localized.Strings
        Help.Text = lcs("Help")
        OK.Text = lcs("OK")
        Apply.Text = lcs("Apply")
        Cancel.Text = lcs("Cancel")
        Me.Text = lcs("FormOptionsCaption")
    End Sub

    Private Sub FormOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer, where no localization is done and no event is raised.
        If Not Me.DesignMode Then
            OnCultureChanged()
            ' Raised after the form's own buttons and caption are localized, giving handlers a
            ' point to localize the pages they added.
            RaiseEvent LoadCulture()
        End If
    End Sub

End Class
