Imports Evdavik.BaseData

''' <summary>
''' Füllt den Navigationsbaum für ein Dokument und wählt den ersten Knoten aus, so dass seine
''' Seite erscheint. Die Anwendung liefert die Knoten.
''' </summary>
Public MustInherit Class TreeBuilder

    Public Overridable Sub BuildTree(ByVal tv As TreeView, ByVal resolver As Evdavik.Nodes.NodeResolver, ByVal doc As IDocument)
        tv.BeginUpdate()
        tv.Nodes.Clear()
        tv.Nodes.AddRange(CreateNodes(doc))
        tv.ExpandAll()
        tv.EndUpdate()
        If resolver IsNot Nothing Then resolver.TreeView = tv
        If tv.Nodes.Count > 0 Then tv.SelectedNode = tv.Nodes(0)
    End Sub

    Protected MustOverride Function CreateNodes(ByVal doc As IDocument) As TreeNode()
End Class
