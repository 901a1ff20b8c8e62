' Shows a row of clickable path labels, one per item, in FlowLayoutPanel1. SetItems adds
' LinkLabels only when there are more items than labels and never removes any: each used label
' gets the item text with one link spanning it that carries the NodeID, and surplus labels are
' blanked. Clicking a label raises PathClicked with that NodeID as target.
Partial Public Class PathControl

    Public Event PathClicked(sender As Object, target As Evdavik.Nodes.NodeID)

    Public Sub SetItems(items As IList(Of KeyValuePair(Of String, Evdavik.Nodes.NodeID)))
        While FlowLayoutPanel1.Controls.Count < items.Count
            Dim p As New LinkLabel With {.AutoSize = True, .BackColor = Me.BackColor, .ForeColor = Me.ForeColor, .ActiveLinkColor = Me.ForeColor, .LinkColor = Me.ForeColor, .LinkBehavior = LinkBehavior.HoverUnderline, .Font = New Font("Verdana", 8.25F)}
            AddHandler p.LinkClicked, AddressOf OnLinkClicked
            FlowLayoutPanel1.Controls.Add(p)
        End While
        For i As Integer = 0 To items.Count - 1
            DirectCast(FlowLayoutPanel1.Controls.Item(i), LinkLabel).Text = items(i).Key
            DirectCast(FlowLayoutPanel1.Controls.Item(i), LinkLabel).Links.Clear()
            DirectCast(FlowLayoutPanel1.Controls.Item(i), LinkLabel).Links.Add(New LinkLabel.Link(0, items(i).Key.Length, items(i).Value))
        Next
        For i As Integer = items.Count To FlowLayoutPanel1.Controls.Count - 1
            DirectCast(FlowLayoutPanel1.Controls.Item(i), LinkLabel).Text = String.Empty
            DirectCast(FlowLayoutPanel1.Controls.Item(i), LinkLabel).Links.Clear()
        Next
    End Sub

    Public Sub OnLinkClicked(sender As Object, args As LinkLabelLinkClickedEventArgs)
        RaiseEvent PathClicked(Me, CType(args.Link.LinkData, Evdavik.Nodes.NodeID))
    End Sub

End Class
