Imports teldarel.common
Imports System.ComponentModel

''' <summary>
''' Settings page that edits the entries of NumberFormats one at a time through the shared
''' m_current. The list box shows one label per format, so a selected index picks the matching
''' format directly. On a selection change, GetCurrency first writes the controls back into the
''' previous entry, then SetCurrency loads the new one. The form's Apply event writes back the entry
''' still shown.
''' </summary>
Public Class NumberFormatPage
    Private nf As NumberFormats
    Private m_current As currency
    Private m_thousand As String
    Private m_million As String
    Public Sub New(ByVal form As BaseData.IFormOptions, ByVal nf As NumberFormats)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = "Zahlenformate"
        Me.nf = nf
        ' Items are added in Formats order, which the selection handler relies on when it indexes
        ' nf.Formats.
        For Each c As currency In nf.Formats
            ListBox1.Items.Add(nf.GetLabel(c.name))
        Next
        AddHandler form.ApplyClicked, AddressOf OnApply
        With Evdavik.GlobalRes.Localized.Strings
		    Me.Text = .Item("Settings.Numberformats")
		    Me.LCurrency.Text = .Item("Settings.Currency")
		    Me.LDecimal.Text = .Item("Settings.Decimal")
		    Me.LExponent.Text = .Item("Settings.Exponent")
		    m_thousand = .Item("Number.ThousandSymbol")
		    m_million = .Item("Number.MillionSymbol")
            ExponentBox.Items.Clear()
		    ExponentBox.Items.Add(.Item("Number.NoExponent"))
		    ExponentBox.Items.Add(.Item("Number.TExponent"))
            ExponentBox.Items.Add(.Item("Number.MExponent"))
        End With
        ListBox1.SelectedIndex = 0 ' Murks: Important to set the first currency as current one
        ' else we later lose information for that first one; after the exponent list is refilled,
        ' so its choice is not cleared
    End Sub

    Protected Sub SetCurrency(ByVal currency As currency)
        m_current = currency
        CurrencyText.Text = m_current.text
        Digits.SetIntValue(m_current.digits)
        ' Only exponents 3 and 6 have their own list entry; any other value, such as 5, shows as
        ' no exponent, and GetCurrency would then store 0.
        Select Case m_current.exponent
            Case 3 : ExponentBox.SelectedIndex = 1
            Case 6 : ExponentBox.SelectedIndex = 2
            Case Else : ExponentBox.SelectedIndex = 0
        End Select
        ' Only the entry named currency may change its text and exponent; for the others
        ' GetCurrency skips these controls and leaves their stored values untouched.
        ExponentBox.Enabled = m_current.name = "currency"
        CurrencyText.Enabled = m_current.name = "currency"
    End Sub

    Protected Sub GetCurrency()
        If CurrencyText.Enabled Then m_current.text = CurrencyText.Text
        If Digits.Enabled Then
            Digits.GetIntValue(m_current.digits)
        End If
        If ExponentBox.Enabled Then
            Select Case ExponentBox.SelectedIndex
                Case 1 : m_current.exponent = 3 : m_current.exponenttext = m_thousand
                Case 2 : m_current.exponent = 6 : m_current.exponenttext = m_million
                Case Else : m_current.exponent = 0 : m_current.exponenttext = String.Empty
            End Select
        End If

    End Sub

    Public Sub OnApply(ByVal bOK As Boolean)
        GetCurrency()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' On the first selection m_current is still Nothing, so there is nothing to write back.
        If Not m_current Is Nothing Then GetCurrency()
        SetCurrency(nf.Formats(ListBox1.SelectedIndex))
    End Sub
End Class
