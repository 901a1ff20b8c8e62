Imports Evdavik.BaseCtrl

Public Class InfoMenu
    Protected mihandlers As List(Of DocumentLinkItemHandler)
    Protected d As ToolStripMenuItem
    Public Sub New(ByVal MenuStrip As MenuStrip, ByVal def As teldarel.common.menu)

        ' Without a definition or items, no menu is added and d stays Nothing, which
        ' OnCultureChanged checks.
        If Not def Is Nothing AndAlso Not def.items Is Nothing Then
            mihandlers = New List(Of DocumentLinkItemHandler)

            d = New ToolStripMenuItem
            Dim mi As teldarel.common.menuitem
            Dim idx As Integer
            ' The menu goes just before the Help menu, or at the end when there is none.
            idx = MenuStrip.Items.IndexOfKey("HelpMenu")
            If idx < 0 Then idx = MenuStrip.Items.Count
            MenuStrip.Items.Insert(idx, d)
            For Each mi In def.items
                Dim b As New ToolStripMenuItem
                ' The ampersand is doubled so it shows literally instead of marking a
                ' mnemonic.
                b.Text = mi.titel.Replace("&", "&&")
                mihandlers.Add(New DocumentLinkItemHandler(b, mi.link))
                d.DropDownItems.Add(b)
            Next
            OnCultureChanged()
            AddHandler GlobalRes.Resources.ResourceCultureChanged, New GlobalRes.EmptyEventHandler(AddressOf OnCultureChanged)
        End If
    End Sub
    Protected Sub OnCultureChanged()
        If Not d Is Nothing Then
            d.Text = "Information"
        End If
    End Sub
End Class
