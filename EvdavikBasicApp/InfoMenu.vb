' Builds an "Information" menu from a menu definition and inserts it before the item keyed
' "HelpMenu", or at the end if there is none. Each definition item becomes a dropdown entry whose
' link is handled by a DocumentLinkItemHandler, and mihandlers holds these handlers while this
' InfoMenu lives. The top item's text is set once and then again on every resource culture change.
Imports Evdavik.BaseCtrl

Public Class InfoMenu
    Protected mihandlers As List(Of DocumentLinkItemHandler)
    Protected infoMenuItem As ToolStripMenuItem
    Public Sub New(ByVal MenuStrip As MenuStrip, ByVal def As teldarel.common.menu)

        ' Without a definition or items, no menu is added and infoMenuItem stays Nothing, which
        ' OnCultureChanged checks.
        If Not def Is Nothing AndAlso Not def.items Is Nothing Then
            mihandlers = New List(Of DocumentLinkItemHandler)

            infoMenuItem = New ToolStripMenuItem
            Dim mi As teldarel.common.menuitem
            Dim idx As Integer
            idx = MenuStrip.Items.IndexOfKey("HelpMenu")
            ' Inserting at Items.Count appends the menu.
            If idx < 0 Then idx = MenuStrip.Items.Count
            MenuStrip.Items.Insert(idx, infoMenuItem)
            For Each mi In def.items
                Dim item As New ToolStripMenuItem
                ' Doubling the ampersands shows them literally instead of making them mnemonic
                ' markers.
                item.Text = mi.titel.Replace("&", "&&")
                mihandlers.Add(New DocumentLinkItemHandler(item, mi.link))
                infoMenuItem.DropDownItems.Add(item)
            Next
            OnCultureChanged()
            AddHandler GlobalRes.Resources.ResourceCultureChanged, New GlobalRes.EmptyEventHandler(AddressOf OnCultureChanged)
        End If
    End Sub
    Protected Sub OnCultureChanged()
        If Not infoMenuItem Is Nothing Then
            ' The same fixed text is applied for every culture.
            infoMenuItem.Text = "Information"
        End If
    End Sub
End Class
