''' <summary>
''' The report screens (jobs 10-19): menu -> dates (and admin's unit picker) -> Show -> grid -> Export.
''' Each test sends its orders on its own day in 2011, so other tests' orders (sent today) stay out.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Maps each signing-in unit user to the unit code that Send registers the lab visit under. The
    ''' admin tests expect exactly these two codes, in this order, in the unit picker and in the
    ''' pcucode column. A user missing from this map, such as admin, makes Units(user) throw
    ''' KeyNotFoundException.
    ''' </summary>
    Private Shared ReadOnly Units As New Dictionary(Of String, String) From {{"nongbua", "03715"}, {"khoksung", "03716"}}
    ''' <summary>
    ''' Dates are formatted with the invariant culture, so the year is Gregorian and "/" is the
    ''' separator whatever the machine's culture is. Grid values are turned to text the same way on
    ''' every machine, e.g. 7.2 never becomes "7,2".
    ''' </summary>
    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>Calls the stand-in as the programs do: GET when body is Nothing, else a JSON POST.</summary>
    Private Shared Function Api(path As String, Optional body As Object = Nothing) As Newtonsoft.Json.Linq.JToken
        ' A fresh client is made for each call. UTF-8 is set so that Thai text in request and
        ' response bodies comes through unchanged.
        Using c As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            c.Headers("Content-Type") = "application/json"
            c.Headers("Authorization") = "Bearer test"
            Dim url = ServerUrl() & path
            ' DownloadString issues the GET and UploadString issues a POST by default. The reply
            ' is parsed as a JToken so that callers can index either an object, as with ("ok") and
            ' ("ln"), or an array, as with (0).
            Return Newtonsoft.Json.Linq.JToken.Parse(If(body Is Nothing, c.DownloadString(url), c.UploadString(url, Newtonsoft.Json.JsonConvert.SerializeObject(body))))
        End Using
    End Function

    ''' <summary>Registers a visit of hn for user's unit (as Form1 does) and sends the tests on day (as the send screens do); returns the LNs.</summary>
    Private Shared Function Send(user As String, hn As String, day As Date, ParamArray codes() As String) As String()
        ' This declares both d and vstdttm: a day in January 2011 with day-of-month 10 gives d =
        ' "2011/01/10" and vstdttm = "2011/01/10 09:00:00". The same vstdttm string is used to
        ' find the visit again on the next lines, so the two must match exactly.
        Dim d = day.ToString("yyyy/MM/dd", Inv), vstdttm = d & " 09:00:00"
        ' Anonymous members such as vstdttm and hn take their variable names as JSON keys.
        ' Registration must answer ok = true, or the test stops before it looks the visit up.
        Assert.True(CBool(Api("/registercard", New With {vstdttm, hn, .cln = "70100", .pttype = "", .register = "test", .bw = "0", .height = "0"})("ok")))
        ' The visit is looked up by hn and the exact visit time, and the vn of the first element
        ' of the returned array is taken.
        Dim vn = CStr(Api("/personovsthn?hn=" & hn & "&vstdttm=" & vstdttm)(0)("vn"))
        ' This attaches the visit to the user's unit. The orders-sent, CBC and admin-picker tests
        ' rely on that unit code to split results between units.
        Api("/registerlab", New With {vn, vstdttm, hn, .pcucode = Units(user), .userid = user})
        ' Each code gets its own registerlbbk call in argument order, so the returned LNs line up
        ' with codes: for codes 076, 050, 071, 077, lns(2) is the 071 order. ToArray forces every
        ' call before the method returns. With no codes, no order is sent and the array is empty.
        Return codes.Select(Function(code) CStr(Api("/registerlbbk", New With {.labcode = code, vn, hn, vstdttm, .requestby = "", .reportby = "",
            .senddate = d, .sendtime = "0900", .pttype = "", .labgroup = "1"})("ln"))).ToArray()
    End Function

    ''' <summary>A result as the lab's own system stores it.</summary>
    Private Shared Sub Result(ln As String, item As String, value As String)
        ' The row is written straight into the labresult table, not through the API. The three
        ' arguments fill @p0, @p1 and @p2 in order.
        Sql("INSERT INTO labresult(ln, item, result) VALUES (@p0, @p1, @p2)", ln, item, value)
    End Sub

    ''' <summary>
    ''' Controls.Find with True also searches nested containers. Single fails the test if no
    ''' control, or more than one control, has the name, and CType throws if the control is not a T.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Sets both dates to day, picks unit in the admin's picker (checking /loadpcucode filled it), presses Show; returns the grid.</summary>
    Private Shared Function Show(f As Form, day As Date, Optional unit As String = Nothing) As DataGridView
        ' The start and end pickers both get the same day, so the report covers that day alone.
        Find(Of DateTimePicker)(f, "dtpStr").Value = day
        Find(Of DateTimePicker)(f, "dtpStp").Value = day
        If unit IsNot Nothing Then
            Dim pick = Find(Of ComboBox)(f, "ComboBoxEx1")
            ' The unit picker is checked only when a unit is passed, which happens in the admin
            ' tests.
            Assert.True(pick.Visible)
            ' The items are bound DataRowView rows, and their pcucode values must come in exactly
            ' this order.
            Assert.Equal({"03715", "03716"}, pick.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("pcucode"))))
            pick.SelectedValue = unit
        End If
        ' Pressing Show must raise no message box at all. Any error box fails the test here.
        Assert.Empty(Boxes(Sub() Find(Of Button)(f, "ButtonX1").PerformClick()))
        Pump(100)
        Return Find(Of DataGridView)(f, "DataGridViewX1")
    End Function

    Private Shared Function Col(grid As DataGridView, name As String) As String()
        ' Cells are converted with the invariant culture. Convert.ToString gives "" for Nothing or
        ' DBNull, so empty cells appear as "" in the array.
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(name).Value, Inv)).ToArray()
    End Function

    Private Shared Function RowOf(grid As DataGridView, name As String, value As String) As DataGridViewRow
        ' Single demands exactly one matching row, so a duplicated hn or ln fails the test as
        ' surely as a missing one does.
        Return grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) Convert.ToString(r.Cells(name).Value, Inv) = value)
    End Function

    ''' <summary>
    ''' Presses Export, with no export folder yet, and reads the .xlsx it reports: row 1 holds the
    ''' grid's column names and row row + 2 the grid row's values (numbers as Excel keeps them);
    ''' the file is removed after.
    ''' </summary>
    Private Shared Sub Exported(f As Form, name As String, row As Integer)
        ' The folder is removed first (recursively), so the export itself has to create it.
        If Directory.Exists("C:/ExportLab") Then Directory.Delete("C:/ExportLab", True)
        Dim grid = Find(Of DataGridView)(f, "DataGridViewX1")
        ' Export must show exactly one message box, and its text is the success message checked
        ' below.
        Dim msg = Assert.Single(Boxes(Sub() Find(Of Button)(f, "ButtonX2").PerformClick()))
        ' The message must end in the export folder, the file-name prefix name, 14 digits and
        ' ".xlsx". The name is spliced into the pattern unescaped, so it has to be plain letters
        ' and underscores, as every caller passes.
        Assert.Matches("^ส่งออกสำเร็จ จัดเก็บไฟล์ที่ C:\\ExportLab\\" & name & "\d{14}\.xlsx$", msg)
        ' The path is cut from the message at "C:\", which the pattern above guarantees is there,
        ' and its backslashes are turned to forward slashes. cells maps a reference such as "B2"
        ' to that cell's text.
        Dim cells As New Dictionary(Of String, String), xlsx = msg.Substring(msg.IndexOf("C:\")).Replace("\", "/")
        ' This is the SpreadsheetML main namespace. The c, is, t and v elements must be looked up
        ' in it or nothing is found.
        Dim ns As Xml.Linq.XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Using zip As New IO.Compression.ZipArchive(File.OpenRead(xlsx))
            ' Only the first worksheet's XML inside the zip package is read.
            For Each c In Xml.Linq.XDocument.Load(zip.GetEntry("xl/worksheets/sheet1.xml").Open()).Descendants(ns + "c")
                ' A cell stored as an inline string takes its text from is/t. Any other cell takes
                ' the text of its v element, which for numbers is the value as Excel writes it.
                cells(c.Attribute("r").Value) = If(CStr(c.Attribute("t")) = "inlineStr", c.Element(ns + "is").Element(ns + "t").Value, c.Element(ns + "v").Value)
            Next
        End Using
        ' The file is deleted before the comparison, so a failing assertion below still leaves no
        ' workbook behind (the folder stays).
        File.Delete(xlsx)
        ' A missing cell reference yields Nothing, which is exactly what an empty grid value is
        ' expected to be.
        Dim cell = Function(r As String) If(cells.ContainsKey(r), cells(r), Nothing)
        For i = 0 To grid.Columns.Count - 1
            ' grid(i, row) indexes by column then row. The column letter is "A" plus i, e.g. i = 2
            ' gives "C", so the grid is assumed to have at most 26 columns.
            Dim v = grid(i, row).Value, letter = ChrW(AscW("A"c) + i)
            ' Nothing, DBNull and "" are expected as an absent cell. A string is expected as-is.
            ' Any other value goes through Double with the round-trip "R" format, so a decimal
            ' 7.20 is expected as "7.2" and 36 as "36".
            Dim expected = If(v Is Nothing OrElse TypeOf v Is DBNull OrElse Equals(v, ""), Nothing,
                If(TypeOf v Is String, CStr(v), Convert.ToDouble(v, Inv).ToString("R", Inv)))
            ' Header row 1 must carry each column's Name, in grid order.
            Assert.Equal(grid.Columns(i).Name, cell(letter & "1"))
            ' Grid row index row sits on sheet row row + 2: row 0 goes to sheet row 2, just under
            ' the header.
            Assert.Equal(expected, cell(letter & (row + 2)))
        Next
    End Sub

    <Fact>
    Public Sub LabResultReportShowsTheChosenLabsResultsAndExports()
        Dim day As New Date(2011, 1, 10)
        Dim ln = Send("nongbua", "000101", day, "222")(0)
        Result(ln, "BUN", "15")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmExportData)(main, main.รายงานผลสงสงตรวจToolStripMenuItem)
            ' The lab picker must list exactly these codes, in this order.
            Assert.Equal({"222", "039", "037", "002", "229", "126", "076", "077", "070", "061", "225"},
                         f.ComboBoxEx1.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("labcode"))))
            ' Choosing 222 restricts the report to that lab code. The grid then holds only the LN
            ' sent with 222.
            f.ComboBoxEx1.SelectedValue = "222"
            Dim grid = Show(f, day)
            Assert.Equal({ln}, Col(grid, "ln"))
            Assert.Equal("15", RowOf(grid, "ln", ln).Cells("result").Value)
            ' The file-name prefix "BUN" follows the lab chosen above, and the single order is
            ' grid row 0.
            Exported(f, "BUN", 0)
        End Using
    End Sub

    <Fact>
    Public Sub AncReportChainFillsTheGridDropsItsTableAndRunsAgain()
        Dim day As New Date(2011, 2, 10)
        ' The LNs come back in code order, so the results below go to 076 (ABO), 050 (HCT, MCV),
        ' 071 (Anti HIV) and 077 (RH).
        Dim lns = Send("nongbua", "000102", day, "076", "050", "071", "077")
        Result(lns(0), "ABO", "B")
        Result(lns(1), "HCT", "36")
        Result(lns(1), "MCV", "80")
        Result(lns(2), "Anti HIV", "Negative")
        Result(lns(3), "RH", "Positive")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmexportanc)(main, main.รายงานผลANCToolStripMenuItem)
            ' Show runs twice on the same form. The second run must give the same row, and the
            ' report_anc table must be gone from the database after each run.
            For run = 1 To 2
                Dim row = RowOf(Show(f, day), "hn", "000102")
                ' The grid column is "AntiHIV" with no space, though the stored item is "Anti
                ' HIV".
                Assert.Equal({"B", "Positive", "36", "80", "Negative"}, {"ABO", "RH", "HCT", "MCV", "AntiHIV"}.Select(Function(c) CStr(row.Cells(c).Value)))
                Assert.Equal("0", Sql("SELECT count(*) FROM sqlite_master WHERE name = 'report_anc'"))
            Next
            Exported(f, "anc", 0)
        End Using
    End Sub

    <Fact>
    Public Sub RhReportShowsTheRhResultsAndExports()
        Dim day As New Date(2011, 3, 10)
        Dim ln = Send("nongbua", "000103", day, "077")(0)
        Result(ln, "RH", "Positive")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmExportRh)(main, main.รายงานผลRHTypingToolStripMenuItem)
            Dim grid = Show(f, day)
            Assert.Equal({ln}, Col(grid, "ln"))
            Assert.Equal("Positive", grid.Rows(0).Cells("result").Value)
            ' A file where the export folder should be: the export fails with its message.
            If Directory.Exists("C:/ExportLab") Then Directory.Delete("C:/ExportLab", True)
            ' A plain file at the folder's path makes creating the folder fail, so the export must
            ' report one box that starts with the failure prefix.
            File.WriteAllText("C:/ExportLab", "")
            Try
                Assert.StartsWith("ส่งออกไม่สำเร็จ ", Assert.Single(Boxes(Sub() f.ButtonX2.PerformClick())))
            Finally
                ' The file is removed in Finally, so the successful export below can create the
                ' folder even if the failure check did not pass.
                File.Delete("C:/ExportLab")
            End Try
            Exported(f, "anc_rhtyping", 0)
        End Using
    End Sub

    <Fact>
    Public Sub NcdReportChainFillsTheGridAndExports()
        Dim day As New Date(2011, 4, 10)
        Dim lns = Send("nongbua", "000104", day, "222", "010")
        ' Weight and height are posted for the visit reached through the first LN. Sql returns
        ' that vn as text.
        Api("/bwheight", New With {.bw = "70", .height = "170", .vn = Sql("SELECT vn FROM lbbk WHERE ln = @p0", lns(0))})
        Result(lns(0), "BUN", "12")
        Result(lns(1), "Creatinine", "0.9")
        Result(lns(1), "eGFR", "95")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmexportncd)(main, main.รายงานผลNCDToolStripMenuItem)
            Dim row = RowOf(Show(f, day), "hn", "000104")
            ' bw and height come from /bwheight, BUN from the 222 order and eGFR from the 010
            ' order. The Creatinine result is stored but not checked.
            Assert.Equal({"70", "170", "12", "95"}, {"bw", "height", "BUN", "eGFR"}.Select(Function(c) CStr(row.Cells(c).Value)))
            ' The found row's own index is passed, not 0, because the row is located by hn.
            Exported(f, "ncd", row.Index)
        End Using
    End Sub

    <Fact>
    Public Sub StoolReportChainFillsTheGridAndExports()
        Dim day As New Date(2011, 5, 10)
        Dim ln = Send("nongbua", "000105", day, "300")(0)
        Result(ln, "Stool exam", "No parasite found")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmexportstool)(main, main.รายงานผลStoolToolStripMenuItem)
            Dim row = RowOf(Show(f, day), "hn", "000105")
            Assert.Equal("No parasite found", row.Cells("Stool").Value)
            Exported(f, "stool", row.Index)
        End Using
    End Sub

    <Fact>
    Public Sub OrdersSentReportShowsTheUnitsOwnOrdersAndAdminSeesAll()
        Dim day As New Date(2011, 6, 10)
        Dim own = Send("nongbua", "000101", day, "001")(0)
        ' This is the same day but a different unit and patient. It gives the unit filter
        ' something to leave out.
        Dim other = Send("khoksung", "000104", day, "001")(0)
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmListSend)(main, main.รายงานการสงตรวจToolStripMenuItem)
            ' The unit user sees only its own order.
            Assert.Equal({own}, Col(Show(f, day), "ln"))
            Exported(f, "listsend", 0)
        End Using
        Using main = SignIn("admin", "admin123")
            Dim grid = Show(Open(Of frmListSend)(main, main.รายงานการสงตรวจToolStripMenuItem), day)
            ' Admin sees both orders, own first, each carrying its unit's code.
            Assert.Equal({own, other}, Col(grid, "ln"))
            Assert.Equal({"03715", "03716"}, Col(grid, "pcucode"))
        End Using
    End Sub

    <Fact>
    Public Sub OrdersByTestIsForAdminOnlyAndCountsEachTest()
        Dim day As New Date(2011, 7, 10)
        ' Code 222 is sent by both units and 225 by one, so the per-test totals below are 2 and 1.
        Send("nongbua", "000101", day, "222", "225")
        Send("khoksung", "000104", day, "222")
        Using main = SignIn("nongbua", "nb1234")
            Dim listSend = Open(Of frmListSend)(main, main.รายงานการสงตรวจToolStripMenuItem)
            ' The unit user gets one refusal box from the by-test menu.
            Assert.Equal({"เมนูนี้เฉพาะผู้ดูและระบบเท่านั้น"}, Boxes(Sub() main.รายงานการสงตรวจแยกTestToolStripMenuItem.PerformClick()))
            Pump()
            ' The refusal opens no window: the orders-sent form is still the only child.
            Assert.Same(listSend, main.MdiChildren.Single())
        End Using
        Using main = SignIn("admin", "admin123")
            Dim f = Open(Of frmListTest)(main, main.รายงานการสงตรวจแยกTestToolStripMenuItem)
            Dim grid = Show(f, day)
            Assert.Equal({"222", "225"}, Col(grid, "labcode"))
            ' The totals are compared as text through Col.
            Assert.Equal({"2", "1"}, Col(grid, "total"))
            Exported(f, "TestAll", 0)
        End Using
    End Sub

    <Fact>
    Public Sub ReportsShowTheErrorWhenTheServerIsDown()
        ' For each report this opens the form while the server is still reachable. It then points
        ' db.server_url at a local port nothing is expected to answer on and presses Show. Exactly
        ' one box must appear, and Export must stay hidden.
        Dim shown = Sub(main As frmMain, item As ToolStripMenuItem)
                        Dim f = Open(Of Form)(main, item)
                        db.server_url = "http://localhost:1"
                        Try
                            Assert.Single(Boxes(Sub() Find(Of Button)(f, "ButtonX1").PerformClick()))
                            Assert.False(Find(Of Button)(f, "ButtonX2").Visible)
                        Finally
                            ' Connectserver is called in Finally, so it runs even when an
                            ' assertion above fails.
                            db.Connectserver()
                        End Try
                    End Sub
        Using main = SignIn("nongbua", "nb1234")
            shown(main, main.รายงานการสงตรวจToolStripMenuItem)
        End Using
        Using main = SignIn("admin", "admin123")
            ' The admin repeats the check on three report screens in turn.
            For Each item In {main.รายงานผลCBCToolStripMenuItem, main.รายงานการสงตรวจแยกTestToolStripMenuItem, main.รายงานผลANCToolStripMenuItem}
                shown(main, item)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PccReportChainFillsTheGridAndExports()
        Dim day As New Date(2011, 8, 10)
        ' lns(0) is the 502 order, which gets FBS, and lns(1) is the 506 order, which gets
        ' Cholesterol.
        Dim lns = Send("nongbua", "000101", day, "502", "506")
        Result(lns(0), "FBS", "98")
        Result(lns(1), "Cholesterol", "180")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmexportpcc)(main, main.รายงานผลPCCToolStripMenuItem)
            Dim row = RowOf(Show(f, day), "hn", "000101")
            Assert.Equal({"98", "180"}, {"FBS", "Cholesterol"}.Select(Function(c) CStr(row.Cells(c).Value)))
            Exported(f, "PCC", row.Index)
        End Using
    End Sub

    <Fact>
    Public Sub CbcReportShowsTheUnitsCbcResultsAndAdminSeesAll()
        Dim day As New Date(2011, 9, 10)
        Dim own = Send("nongbua", "000103", day, "501")(0)
        Dim other = Send("khoksung", "000104", day, "501")(0)
        ' Only the unit's own order gets results. The other unit's order has none.
        Result(own, "WBC", "7.2")
        Result(own, "Hb", "12.5")
        Using main = SignIn("nongbua", "nb1234")
            Dim f = Open(Of frmexportcbc)(main, main.รายงานผลCBCToolStripMenuItem)
            Dim grid = Show(f, day)
            Assert.Equal({own}, Col(grid, "ln"))
            Assert.Equal({"7.2", "12.5"}, {"WBC", "Hb"}.Select(Function(c) CStr(grid.Rows(0).Cells(c).Value)))
            Exported(f, "CBC_PCC", 0)
        End Using
        Using main = SignIn("admin", "admin123")
            Dim grid = Show(Open(Of frmexportcbc)(main, main.รายงานผลCBCToolStripMenuItem), day)
            Assert.Equal({own, other}, Col(grid, "ln"))
            ' These are the unit names for 03715 and 03716, in the same order as the LNs.
            Assert.Equal({"รพ.สต.บ้านหนองบัว", "รพ.สต.บ้านโคกสูง"}, Col(grid, "pcuname"))
        End Using
    End Sub

    <Fact>
    Public Sub AdminPicksTheUnitOnEachReportScreen()
        Dim day As New Date(2011, 10, 10)
        ' Both units send the same four codes for different patients, so each unit filter must
        ' leave exactly one hn.
        Send("nongbua", "000102", day, "077", "222", "300", "502")
        Send("khoksung", "000105", day, "077", "222", "300", "502")
        Using main = SignIn("admin", "admin123")
            For Each item In {main.รายงานผลANCToolStripMenuItem, main.รายงานผลRHTypingToolStripMenuItem, main.รายงานผลNCDToolStripMenuItem,
                              main.รายงานผลStoolToolStripMenuItem, main.รายงานผลPCCToolStripMenuItem}
                ' The screens are of different form types, so each is opened as Form and its
                ' controls are found by name.
                Dim f = Open(Of Form)(main, item)
                ' Picking 03716 and then 03715 on the same form shows that changing the unit
                ' refreshes the grid.
                Assert.Equal({"000105"}, Col(Show(f, day, "03716"), "hn"))
                Assert.Equal({"000102"}, Col(Show(f, day, "03715"), "hn"))
            Next
        End Using
    End Sub
End Class
