Imports Evdavik.Elements.Table.excelexport
Imports Evdavik.ErrorHandler

Public Class Export
	Public Shared Sub CmdExcelExport()
		Dim g As System.Drawing.Graphics = Nothing
		Try
			NavBase.Program.Instance.BeginWaitCursor()
			' Without a current node nothing is exported.
			If Not NavBase.Program.Instance.CurrentNode Is Nothing Then
                g = NavBase.Program.MainWindow.CreateGraphics()
                If NavBase.Program.Instance.CurrentNode.IsTableSelected Then
                    ExportTable(g, NavBase.Program.Instance.CurrentNode.GetSelectedTable())
                Else
                    'AllTables
                    Dim tables As Render.TableRenderInfo() = NavBase.Program.Instance.CurrentNode.GetTables()
                    If tables.Length > 0 Then
                        Dim Info As ExportInfo = Nothing
                        ' The first table with rows starts the export; the returned info lets later
                        ' tables append to the same export. Empty tables are skipped.
                        If tables(0).GetTable().rows.Count > 0 Then Info = ExportTable(g, tables(0).GetTable())
                        For i As Integer = 1 To tables.Length - 1
                            If tables(i).GetTable().rows.Count > 0 Then Info = ExportTable(Info, g, tables(i).GetTable())
                        Next
                    End If
                End If

			End If
		Catch ex As Exception
			ReportError(ex)
		Finally
            ' Runs on success and error, so the wait cursor is always restored and the graphics released.
            NavBase.Program.Instance.EndWaitCursor()
            If g IsNot Nothing Then g.Dispose()
		End Try

	End Sub

End Class
