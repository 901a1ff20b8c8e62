Imports System.Drawing.Printing
Imports Evdavik.Render

''' <summary>
''' Drucken, Druckvorschau und Seite einrichten: gedruckt wird die Seite des aktuellen Knotens,
''' mit Kopf- und Fußzeile aus der Einstellung "Printing".
''' </summary>
Public Class PrintManager
    Private m_pagesettings As PageSettings

    Public Sub New()
        ' Die Optionsseite bearbeitet dieses Objekt, daher muss es in den Einstellungen stehen.
        If Evdavik.GlobalRes.My.Settings.Item("Printing") Is Nothing Then Evdavik.GlobalRes.My.Settings.Item("Printing") = New HeaderFooter
    End Sub

    Public Function CreatePrintDocument() As HeadedPrintDocument
        Dim pd As New HeadedPrintDocument
        pd.HeaderFooter = CType(Evdavik.GlobalRes.My.Settings.Item("Printing"), HeaderFooter)
        pd.FileName = NavBase.Program.CurrentDocumentName
        If m_pagesettings IsNot Nothing Then pd.DefaultPageSettings = m_pagesettings
        AddHandler pd.PrintPage, AddressOf OnPrintPage
        NavBase.Program.Instance.prepareprintdocument(pd)
        Return pd
    End Function

    Public Sub CmdPrint()
        Using pd As HeadedPrintDocument = CreatePrintDocument(), dlg As New PrintDialog
            dlg.Document = pd
            If dlg.ShowDialog() = DialogResult.OK Then pd.Print()
        End Using
    End Sub

    Public Sub CmdPrintPreview()
        Using pd As HeadedPrintDocument = CreatePrintDocument(), dlg As New PrintPreviewDialog
            dlg.Document = pd
            dlg.ShowDialog()
        End Using
    End Sub

    Public Sub CmdPageSetup()
        If m_pagesettings Is Nothing Then m_pagesettings = New PageSettings
        Using dlg As New PageSetupDialog
            dlg.PageSettings = m_pagesettings
            dlg.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Die Seite des Knotens als Bild, höchstens in Originalgröße, innerhalb der Ränder.
    ''' </summary>
    Protected Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim node As Evdavik.Nodes.FormNode = NavBase.Program.Instance.CurrentNode
        If node Is Nothing OrElse node.control() Is Nothing Then Return
        Dim c As Control = node.control()
        Using bmp As New Bitmap(Math.Max(1, c.Width), Math.Max(1, c.Height))
            Zeichne(c, bmp, Point.Empty)
            Dim scale As Single = Math.Min(1.0F, Math.Min(CSng(e.MarginBounds.Width / bmp.Width), CSng(e.MarginBounds.Height / bmp.Height)))
            e.Graphics.DrawImage(bmp, e.MarginBounds.Left, e.MarginBounds.Top, bmp.Width * scale, bmp.Height * scale)
        End Using
    End Sub

    ''' <summary>
    ''' Zeichnet c an p in bmp, samt der untergeordneten Controls: die malt DrawToBitmap unter Mono nicht mit.
    ''' </summary>
    Friend Shared Sub Zeichne(ByVal c As Control, ByVal bmp As Bitmap, ByVal p As Point)
        c.DrawToBitmap(bmp, New Rectangle(p, c.Size))
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        For i As Integer = c.Controls.Count - 1 To 0 Step -1
            If c.Controls(i).Visible Then Zeichne(c.Controls(i), bmp, p + CType(c.Controls(i).Location, Size))
        Next
    End Sub
End Class
