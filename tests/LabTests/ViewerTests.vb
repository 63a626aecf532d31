''' <summary>pcc.exe's frmShowLab: one patient's lab orders and an order's results.</summary>
Public Class ViewerTests

    <Fact>
    Public Sub ViewerShowsTheResultsOfTheOrderClickedOrReachedByArrowKeys()
        UseServer()
        Dim vn = Sql("INSERT INTO ovst(hn, vstdttm, pcucode) VALUES ('000105', '2026-01-05 09:00:00', '03716'); SELECT last_insert_rowid()")
        Dim order = Function(code As String) Sql("INSERT INTO lbbk(labcode, vn, hn, senddate) VALUES (@p0, @p1, '000105', '2026-01-05'); SELECT last_insert_rowid()", code, vn)
        Dim hct = order("002"), hba1c = order("225")
        Sql("INSERT INTO labresult(ln, item, result) VALUES (@p0, 'HCT', '36'), (@p1, 'HbA1c', '6.1')", hct, hba1c)
        pcc.db.pHn = "000105"
        pcc.db.Connectserver()
        Using viewer As New pcc.frmShowLab
            viewer.Show()
            For i = 1 To 50
                Pump(100)
                If Form.ActiveForm Is viewer Then Exit For
            Next
            Dim grid = viewer.DataGridViewX1
            ' The LN column stays in the grid, hidden, and the other columns get their widths.
            Assert.Equal("False 130 280", String.Join(" ", grid.Columns(0).Visible, grid.Columns(1).Width, grid.Columns(2).Width))
            Dim shown = Function() CStr(grid.SelectedRows(0).Cells(0).Value) & " " & CStr(viewer.DataGridViewX2.Rows(0).Cells(0).Value) & " " & CStr(viewer.DataGridViewX2.Rows(0).Cells(1).Value)
            ' Newest first: HbA1c's row is just above HCT's.
            ClickCell(grid, 1, grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = hct).Index)
            Assert.True(viewer.GroupPanel2.Visible)
            Assert.Equal(hct & " HCT 36", shown())
            Press(grid, "Up")
            Assert.Equal(hba1c & " HbA1c 6.1", shown())
            Press(grid, "Down")
            Assert.Equal(hct & " HCT 36", shown())
            ' With the server unreachable, clicking an order leaves the viewer open.
            pcc.db.server_url = "http://localhost:1"
            ClickCell(grid, 1, 0)
            pcc.db.Connectserver()
            Press(grid, "Escape")
            Assert.True(viewer.IsDisposed)
        End Using
    End Sub
End Class
