''' <summary>Registering a visit (Form1) and sending lab orders on it from the five send screens, as unit 03715.</summary>
Public Class SendLabTests
    ''' <summary>
    ''' These are the expected send lists, comma-joined as Col0 builds them. They follow the two
    ''' routine buttons, ButtonX3 and ButtonX4, on the NCD screen.
    ''' </summary>
    Private Const DM = "001,225,222,010,011,036,038,037,039", HT = "222,010,011,042,036,038,037,039,040"
    ''' <summary>
    ''' These are the ANC screen's expected lists after its three routine buttons, ButtonX3,
    ''' ButtonX4 and ButtonX5.
    ''' </summary>
    Private Const Anc1 = "002,229,126,076,077,070,061,071", Anc2 = "002,061,071", Husband = "229,126,076,077,070,061,071"

    ''' <summary>
    ''' The field is Shared, so the count carries across tests in this class, and the first new
    ''' patient is 201.
    ''' </summary>
    Private Shared lastHn As Integer = 200

    Private Function SignInUnit() As frmMain
        Return SignIn("nongbua", "nb1234")
    End Function

    ''' <summary>A new patient (HN 000201, 000202, ...), so that the unit's order history holds this test's orders alone.</summary>
    Private Function NewPatient(male As String) As String
        lastHn += 1
        ' The counter is bumped first and then padded to six digits: 201 becomes "000201".
        Dim hn = lastHn.ToString("000000")
        ' The cid is "3" followed by the hn and six zeros, e.g. "3000201000000", 13 characters in
        ' all. The prefix is chosen by male = "1" or anything else, and pttype is always '12'.
        Sql("INSERT INTO patient(hn, cid, pname, fname, lname, pttype, male, brthdate) VALUES (@p0, @p1, @p2, 'ทดสอบ', 'ใหม่', '12', @p3, '1990-01-01')",
            hn, "3" & hn & "000000", If(male = "1", "นาย", "นาง"), male)
        Return hn
    End Function

    ''' <summary>Types text in a box and presses Enter; returns the message boxes shown.</summary>
    Private Function Enter(box As Control, text As String) As List(Of String)
        box.Text = text
        ' Text is set directly, with no key events, and then a single Return key press is sent.
        Return Boxes(Sub() Press(box, "Return"))
    End Function

    Private Function Click(button As Button) As List(Of String)
        Return Boxes(Sub() button.PerformClick())
    End Function

    ''' <summary>Double-clicks a row's first cell, as the user picks a test in the search grid.</summary>
    Private Sub Pick(grid As DataGridView, row As Integer)
        ClickCell(grid, 0, row, 2)
    End Sub

    ''' <summary>The first column of a grid's rows (at most n), comma-separated.</summary>
    Private Function Col0(grid As DataGridView, Optional n As Integer = 99) As String
        ' The grid's new-entry row is skipped and at most n rows are taken. An empty grid gives
        ' "".
        Return String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Take(n).Select(Function(r) CStr(r.Cells(0).Value)))
    End Function

    Private Function Orders(vn As String) As String
        ' The inner query orders by ln, so group_concat lists codes in send order. A visit with no
        ' orders gives "", as the refused-send test expects.
        Return Sql("SELECT group_concat(labcode) FROM (SELECT labcode FROM lbbk WHERE vn = @p0 ORDER BY ln)", vn)
    End Function

    ''' <summary>Checks that the history grid is shown and starts with the visit's orders, newest first.</summary>
    Private Sub HistoryShows(grid As DataGridView, vn As String)
        Assert.True(grid.Visible)
        ' The visit's LNs are listed newest first, and only that many leading grid rows are
        ' compared, so older history may follow them.
        Dim lns = Sql("SELECT group_concat(ln) FROM (SELECT ln FROM lbbk WHERE vn = @p0 ORDER BY ln DESC)", vn)
        Assert.Equal(lns, Col0(grid, lns.Split(","c).Length))
    End Sub

    ''' <summary>Registers today's visit for the patient through Form1 and returns its VN.</summary>
    Private Function Visit(main As frmMain, hn As String) As String
        ' The highest vn is recorded before registering. COALESCE gives 0 when ovst is empty.
        Dim last = Sql("SELECT COALESCE(max(vn), 0) FROM ovst")
        Dim reg = Open(Of Form1)(main, main.ลงทะเบยนToolStripMenuItem)
        Assert.Empty(Enter(reg.txtSearchHn, hn))
        Assert.Equal(hn, reg.txtHn.Text)
        Assert.Empty(Click(reg.ButtonX1))
        ' The new visit is this hn's row above the recorded maximum.
        Return Sql("SELECT vn FROM ovst WHERE vn > @p0 AND hn = @p1", last, hn)
    End Function

    <Fact>
    Public Sub RegisterFindsByHnAndSavesTheVisitForTheUnit()
        Using main = SignInUnit()
            Dim last = Sql("SELECT COALESCE(max(vn), 0) FROM ovst")
            Dim reg = Open(Of Form1)(main, main.ลงทะเบยนToolStripMenuItem)
            Assert.Empty(Enter(reg.txtSearchHn, "000102"))
            ' The checked fields are hn, first name, last name, cid and the insurance-type text,
            ' in that order.
            Assert.Equal({"000102", "นางสมศรี", "ใจดี", "3410100987657", "บัตรประกันสุขภาพถ้วนหน้า"}, {reg.txtHn.Text, reg.txtTHFname.Text, reg.txtTHLname.Text, reg.txtCid.Text, reg.TextBoxX2.Text})
            Assert.Empty(Click(reg.ButtonX1))
            ' The saved visit must carry unit 03715, user nongbua and pttype '12'. The NotEqual
            ' check below confirms the row was found.
            Dim vn = Sql("SELECT vn FROM ovst WHERE vn > @p0 AND hn = '000102' AND pcucode = '03715' AND userid = 'nongbua' AND pttype = '12'", last)
            Assert.NotEqual("", vn)
            ' The oday table name is "o", then day and month, then the last two digits of the
            ' Buddhist-era year, which is the Gregorian year plus 543, taken mod 100.
            Dim day = "o" & Now.ToString("ddMM") & ((Now.Year + 543) Mod 100).ToString("00")
            Assert.Equal(day & "|000102|สมศรี|ใจดี|2", Sql("SELECT tablename, hn, fname, lname, male FROM oday WHERE vn = @p0", vn))
            ' A successful save empties the form, including the search box.
            Assert.Equal("", reg.txtHn.Text & reg.txtTHFname.Text & reg.txtCid.Text & reg.txtSearchHn.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterReportsUnknownHnRefusesSaveFindsByCidAndClears()
        Using main = SignInUnit()
            Dim reg = Open(Of Form1)(main, main.ลงทะเบยนToolStripMenuItem)
            ' An unknown HN gives one not-found box with the searched HN inside it.
            Assert.Equal({"ไม่พบข้อมูล : 999999 ที่ค้นหา"}, Enter(reg.txtSearchHn, "999999"))
            ' Saving with no patient loaded gives one failure box and no visit.
            Assert.Equal({"บันทึกไม่สำเร็จ"}, Click(reg.ButtonX1))
            Assert.Empty(Enter(reg.txtSearchCid, "3100600234561"))
            Assert.Equal("000104|นายประเสริฐ", reg.txtHn.Text & "|" & reg.txtTHFname.Text)
            ' ButtonX2 clears every field, including both search boxes.
            Assert.Empty(Click(reg.ButtonX2))
            Assert.Equal("", reg.txtHn.Text & reg.txtTHFname.Text & reg.txtCid.Text & reg.TextBoxX2.Text & reg.txtSearchHn.Text & reg.txtSearchCid.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NcdSendsPickedTestsWeightAndHeight()
        Using main = SignInUnit()
            Dim vn = Visit(main, "000101")
            Dim frm = Open(Of frmSendLab)(main, main.สงLabToolStripMenuItem)
            Assert.Empty(Enter(frm.txtSearchHn, "000101"))
            Assert.Equal("นายสมชาย", frm.txtTHFname.Text)
            Assert.Empty(Enter(frm.TextBoxX4, "70.5"))
            Assert.Empty(Enter(frm.TextBoxX5, "168"))
            ' Each search is followed by a pick of the first result row. The send list keeps the
            ' picks in the order they were made.
            Assert.Empty(Enter(frm.txtSearchLab, "hba1c"))
            Pick(frm.DataGridViewX1, 0)
            Assert.Empty(Enter(frm.txtSearchLab, "fbs"))
            Pick(frm.DataGridViewX1, 0)
            Assert.Equal("225,001", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("225,001", Orders(vn))
            ' The NCD send stores the typed weight and height on the visit and sets labtype "0".
            ' The other send screens set "1", "2" or "p".
            Assert.Equal("70.5|168|0", Sql("SELECT bw, height, labtype FROM ovst WHERE vn = @p0", vn))
            ' After a successful send, the patient, weight and search fields are empty.
            Assert.Equal("", frm.txtHn.Text & frm.TextBoxX4.Text & frm.txtSearchHn.Text)
            ' The same visit again shows its orders in the history; Escape asks, and only Yes clears.
            Assert.Empty(Enter(frm.txtSearchHn, "000101"))
            HistoryShows(frm.DataGridViewX2, vn)
            ' The second argument answers the confirm box. After No the patient stays loaded.
            Assert.Equal({"ต้องการยกเลิกใช่หรือไม่"}, Boxes(Sub() Press(frm, "Escape"), DialogResult.No))
            Assert.Equal("000101", frm.txtHn.Text)
            Assert.Equal({"ต้องการยกเลิกใช่หรือไม่"}, Boxes(Sub() Press(frm, "Escape"), DialogResult.Yes))
            Assert.Equal("", frm.txtHn.Text & frm.txtSearchHn.Text)
            Assert.False(frm.DataGridViewX2.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub NcdRefusesMissingWeightOrHeightAndSendsARoutineFoundById()
        Using main = SignInUnit()
            Dim vn = Visit(main, "000105")
            Dim frm = Open(Of frmSendLab)(main, main.สงLabToolStripMenuItem)
            ' This screen's not-found box adds a request to register, which Form1's box does not.
            Assert.Equal({"ไม่พบข้อมูล : 999999 ที่ค้นหากรุณาลงทะเบียน"}, Enter(frm.txtSearchHn, "999999"))
            Assert.Empty(Enter(frm.txtSearchCid, "3410100555552"))
            ' An empty weight gives a box and leaves the height box disabled.
            Assert.Equal({"กรุณากรอกน้ำหนัก"}, Enter(frm.TextBoxX4, ""))
            Assert.False(frm.TextBoxX5.Enabled)
            Enter(frm.TextBoxX4, "55")
            ' With weight given, an empty height gives a box and keeps the first routine button
            ' disabled.
            Assert.Equal({"กรุณากรอกส่วนสูง"}, Enter(frm.TextBoxX5, ""))
            Assert.False(frm.ButtonX3.Enabled)
            Enter(frm.TextBoxX5, "158")
            Assert.Equal({"ไม่พบข้อมูล : zzz ที่ค้นหา"}, Enter(frm.txtSearchLab, "zzz"))
            ' Each routine button replaces the list rather than adding to it: after ButtonX4 only
            ' HT remains.
            Click(frm.ButtonX3)
            Assert.Equal(DM, Col0(frm.DataGridViewX3))
            Click(frm.ButtonX4)
            Assert.Equal(HT, Col0(frm.DataGridViewX3))
            ' Height is emptied first, giving the height box. With both empty, the weight box
            ' appears, so weight is checked before height.
            frm.TextBoxX5.Text = ""
            Assert.Equal({"กรุณากรอกส่วนสูง"}, Click(frm.ButtonX1))
            frm.TextBoxX4.Text = ""
            Assert.Equal({"กรุณากรอกน้ำหนัก"}, Click(frm.ButtonX1))
            ' Neither refused send stored any order.
            Assert.Equal("", Orders(vn))
            frm.TextBoxX4.Text = "55"
            frm.TextBoxX5.Text = "158"
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal(HT, Orders(vn))
            Assert.Empty(Enter(frm.txtSearchCid, "3410100555552"))
            HistoryShows(frm.DataGridViewX2, vn)
            ' After a routine was sent, a test picked by hand starts a list of its own.
            Enter(frm.TextBoxX4, "55")
            Enter(frm.TextBoxX5, "158")
            Enter(frm.txtSearchLab, "fbs")
            Pick(frm.DataGridViewX1, 0)
            Assert.Equal("001", Col0(frm.DataGridViewX3))
        End Using
    End Sub

    <Fact>
    Public Sub NcdCancelDropsThePickedTestsAndASingleOrderShowsInTheHistory()
        Using main = SignInUnit()
            Dim hn = NewPatient("1")
            Dim vn = Visit(main, hn)
            Dim frm = Open(Of frmSendLab)(main, main.สงLabToolStripMenuItem)
            ' This reloads the patient, fills weight and height, searches, and picks the first
            ' result.
            Dim pickFor = Sub(search As String)
                              Assert.Empty(Enter(frm.txtSearchHn, hn))
                              Enter(frm.TextBoxX4, "60")
                              Enter(frm.TextBoxX5, "160")
                              Assert.Empty(Enter(frm.txtSearchLab, search))
                              Pick(frm.DataGridViewX1, 0)
                          End Sub
            pickFor("hba1c")
            ' ButtonX2 drops the picked test without asking, so the later fbs pick stands alone as
            ' "001".
            Assert.Empty(Click(frm.ButtonX2))
            pickFor("fbs")
            Assert.Equal("001", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("001", Orders(vn))
            Assert.Empty(Enter(frm.txtSearchHn, hn))
            HistoryShows(frm.DataGridViewX2, vn)
        End Using
    End Sub

    <Fact>
    Public Sub AncSendsPickedTestsWithGestationalAge()
        Using main = SignInUnit()
            Dim hn = NewPatient("2")
            Dim vn = Visit(main, hn)
            Dim frm = Open(Of frmSendLabAnc)(main, main.สงLabANCToolStripMenuItem)
            ' On the first pass the picked test is dropped by Escape. On the second pass it is
            ' picked again, so the list ends with one "050", not two.
            For Each escaped In {True, False}
                Assert.Empty(Enter(frm.txtSearchHn, hn))
                ' Lab search stays disabled until a gestational age is entered.
                Assert.False(frm.txtSearchLab.Enabled)
                Assert.Equal({"กรุณากรอกอายุครรภ์"}, Enter(frm.TextBoxX4, ""))
                Assert.Empty(Enter(frm.TextBoxX4, "12"))
                Assert.Empty(Enter(frm.txtSearchLab, "cbc"))
                Pick(frm.DataGridViewX1, 0)
                ' Escape, answered Yes, drops the test picked before it.
                If escaped Then Assert.Equal({"ต้องการยกเลิกใช่หรือไม่"}, Boxes(Sub() Press(frm, "Escape"), DialogResult.Yes))
            Next
            Assert.Equal("050", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("050", Orders(vn))
            ' Every order row of the visit gets pttype 62.
            Assert.Equal("62", Sql("SELECT group_concat(pttype) FROM lbbk WHERE vn = @p0", vn))
            ' The visit gets the gestational age 12, pttype 62 (replacing the patient's 12) and
            ' labtype 1.
            Assert.Equal("12|62|1", Sql("SELECT ga, pttype, labtype FROM ovst WHERE vn = @p0", vn))
            Assert.Empty(Enter(frm.txtSearchHn, hn))
            HistoryShows(frm.DataGridViewX2, vn)
        End Using
    End Sub

    <Fact>
    Public Sub AncGivesMaleADashAndSendsTheRoutines()
        Using main = SignInUnit()
            Dim vn = Visit(main, "000104")
            Dim frm = Open(Of frmSendLabAnc)(main, main.สงLabANCToolStripMenuItem)
            Assert.Empty(Enter(frm.txtSearchCid, "3100600234561"))
            ' A male patient gets "-" as gestational age, and lab search is enabled at once.
            Assert.Equal("-", frm.TextBoxX4.Text)
            Assert.True(frm.txtSearchLab.Enabled)
            ' Each of the three routine buttons replaces the list in turn, and only the last list,
            ' Husband, is sent.
            Click(frm.ButtonX3)
            Assert.Equal(Anc1, Col0(frm.DataGridViewX3))
            Click(frm.ButtonX4)
            Assert.Equal(Anc2, Col0(frm.DataGridViewX3))
            Click(frm.ButtonX5)
            Assert.Equal(Husband, Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal(Husband, Orders(vn))
            Assert.Equal("-|62|1", Sql("SELECT ga, pttype, labtype FROM ovst WHERE vn = @p0", vn))
            Assert.Empty(Enter(frm.txtSearchCid, "3100600234561"))
            HistoryShows(frm.DataGridViewX2, vn)
            ' After a routine was sent, a test picked by hand starts a list of its own.
            Assert.Empty(Enter(frm.txtSearchLab, "cbc"))
            Pick(frm.DataGridViewX1, 0)
            Assert.Equal("050", Col0(frm.DataGridViewX3))
        End Using
    End Sub

    <Fact>
    Public Sub StoolListsItsTestsAndSendsThePicked()
        Using main = SignInUnit()
            Dim vn = Visit(main, "000102")
            Dim frm = Open(Of frmSendLabStool)(main, main.สงLabStoolToolStripMenuItem)
            Assert.Empty(Enter(frm.txtSearchHn, "000102"))
            ' The stool screen lists 300 and 301 as soon as the patient is found.
            Assert.Equal("300,301", Col0(frm.DataGridViewX3))
            Pick(frm.DataGridViewX1, 1)
            ' Picking row 1 of the search grid leaves the send list as it was.
            Assert.Equal("300,301", Col0(frm.DataGridViewX3))
            Assert.Empty(Enter(frm.txtSearchLab, "occult"))
            ' A search narrows the send list itself, here to 301 alone.
            Assert.Equal("301", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("301", Orders(vn))
            Assert.Equal("2", Sql("SELECT labtype FROM ovst WHERE vn = @p0", vn))
        End Using
    End Sub

    <Fact>
    Public Sub PapSmearListsItsTestsAndSendsThem()
        Using main = SignInUnit()
            Dim vn = Visit(main, "000105")
            Dim frm = Open(Of frmpap)(main, main.สงLabPAPSMEARToolStripMenuItem)
            Assert.Empty(Enter(frm.txtSearchHn, "000105"))
            ' The PAP list is filled as soon as the patient is found, and it is sent unchanged.
            Assert.Equal("400,401", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("400,401", Orders(vn))
            Assert.Equal("2", Sql("SELECT labtype FROM ovst WHERE vn = @p0", vn))
            Assert.Empty(Enter(frm.txtSearchCid, "3410100555552"))
            HistoryShows(frm.DataGridViewX2, vn)
            ' An unreachable server gives the not-found message.
            db.server_url = "http://localhost:1"
            ' With the server unreachable, the HN search gives the same box as an unregistered HN.
            Assert.Equal({"ไม่พบข้อมูล : 000105 ที่ค้นหากรุณาลงทะเบียน"}, Enter(frm.txtSearchHn, "000105"))
            db.Connectserver()
        End Using
    End Sub

    <Fact>
    Public Sub PccSendsPickedTests()
        Using main = SignInUnit()
            Dim hn = NewPatient("1")
            Dim vn = Visit(main, hn)
            Dim frm = Open(Of frmpcc)(main, main.สงLabPCCToolStripMenuItem)
            Assert.Empty(Enter(frm.txtSearchHn, hn))
            Assert.Empty(Enter(frm.txtSearchLab, "fbs"))
            ' The search grid holds only 502 for "fbs".
            Assert.Equal("502", Col0(frm.DataGridViewX1))
            Pick(frm.DataGridViewX1, 0)
            Assert.Equal("502", Col0(frm.DataGridViewX3))
            Assert.Empty(Click(frm.ButtonX1))
            Assert.Equal("502", Orders(vn))
            ' PCC sends mark the visit with labtype "p".
            Assert.Equal("p", Sql("SELECT labtype FROM ovst WHERE vn = @p0", vn))
            Assert.Empty(Enter(frm.txtSearchHn, hn))
            HistoryShows(frm.DataGridViewX2, vn)
            ' An unreachable server gives the not-found message.
            db.server_url = "http://localhost:1"
            Assert.Equal({"ไม่พบข้อมูล : " & hn & " ที่ค้นหากรุณาลงทะเบียน"}, Enter(frm.txtSearchHn, hn))
            db.Connectserver()
        End Using
    End Sub
End Class
