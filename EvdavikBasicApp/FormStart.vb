''' <summary>
''' A license entry dialog that collects user, company and license number and checks them through
''' Setupoptions.SetID against the public field s. The outcome is reported through DialogResult: OK
''' only after a successful check, Cancel, or Retry from the config button. A caller reads
''' setupoptions after OK, because m_setup is rebuilt on every OK click, including failed ones. The
''' button and label texts are localized on load and again whenever the resource culture changes.
''' </summary>
Public Class FormStart

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Text = BaseMainWindow.AppName

    End Sub

    ''' <summary>
    ''' Panel1 is used as a single-slot holder: the setter clears it before adding, and the getter
    ''' returns its first control, or Nothing when it is empty.
    ''' </summary>
    Public Property Logo() As System.Windows.Forms.Control
        Get
            If (Panel1.Controls.Count = 0) Then
                Return Nothing
            End If
            Return Panel1.Controls(0)
        End Get
        Set(ByVal value As System.Windows.Forms.Control)
            Panel1.Controls.Clear()
            Panel1.Controls.Add(value)
        End Set
    End Property
    Private m_setup As Setupoptions

    Public ReadOnly Property setupoptions() As Setupoptions
        Get
            Return m_setup
        End Get
    End Property
    Public s As Something
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        m_setup = New Setupoptions
        m_setup.UserName = Me.User.Text
        m_setup.CompanyName = Me.Company.Text
        If Not m_setup.SetID(Me.Licence.Text, s) Then
            Evdavik.Message.Box("Ungültiger Lizenz-Nummer, oder inkompatibel zu Lizenz-Nehmer")
            ' Resetting to None keeps the dialog open after a failed check, so the user can
            ' correct the entry.
            Me.DialogResult = DialogResult.None
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ConfigButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigButton.Click
        ' Retry lets the caller tell this choice apart from Cancel.
        Me.DialogResult = DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub FormStart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The handler is attached only at run time. The immediate call sets the texts before the
        ' form is first shown.
        If Not DesignMode Then
            AddHandler GlobalRes.Resources.ResourceCultureChanged, AddressOf OnResourceCultureChanged
            OnResourceCultureChanged()
        End If
    End Sub

    Public Sub OnResourceCultureChanged()

        Dim r As GlobalRes.LocalizedStrings = GlobalRes.Localized.Strings

        OKButton.Text = r("OK")
        CancelButton.Text = r("Cancel")
        ConfigButton.Text = r("LicenseOther")
        LabelUser.Text = r("LicenseUser")
        LabelLicense.Text = r("LicenseLicense")
        LabelCompany.Text = r("LicenseCompany")

    End Sub
End Class
