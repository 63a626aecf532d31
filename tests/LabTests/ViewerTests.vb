''' <summary>pcc.exe's frmShowLab: one patient's lab orders and an order's results.</summary>
Public Class ViewerTests

    <Fact>
    Public Sub ViewerListsOrdersAndShowsTheChosenOrdersResults()
        UseServer()
        Dim ln = Sql("INSERT INTO ovst(hn, vstdttm, pcucode) VALUES ('000105', '2026-01-05 09:00:00', '03716');" &
                     "INSERT INTO lbbk(labcode, vn, hn, senddate) VALUES ('002', last_insert_rowid(), '000105', '2026-01-05');" &
                     "SELECT last_insert_rowid()")
        Sql("INSERT INTO labresult(ln, item, result) VALUES (@p0, 'HCT', '36')", ln)
        pcc.db.pHn = "000105"
        pcc.db.Connectserver()
        Using viewer As New pcc.frmShowLab
            viewer.Show()
            Pump()
            Dim row = viewer.DataGridViewX1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = ln)
            row.Selected = True
            GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(viewer.DataGridViewX1, {New DataGridViewCellEventArgs(1, row.Index)})
            Pump()
            Assert.True(viewer.GroupPanel2.Visible)
            Assert.Equal("HCT", viewer.DataGridViewX2.Rows(0).Cells(0).Value)
            Assert.Equal("36", viewer.DataGridViewX2.Rows(0).Cells(1).Value)
            Press(viewer, ChrW(27))
            Pump()
            Assert.True(viewer.IsDisposed)
        End Using
    End Sub
End Class
