' Reports.vb - the report calls of the stand-in for the lab web service, written for this project.
' Every report is computed from the stored orders (lbbk), visits (ovst: the unit is ovst.pcucode),
' patients and results (labresult), for one unit and an inclusive range of order send dates.
Public Module Reports

    ' One row per lab report or chain update: path, chain ("lab" = a /labreport... list), column,
    ' labcode, and optionally a panel labcode and the item read from that panel's results.
    ' A value comes from the visit's (or the order's) result of labcode, or else from item of panel.
    Private ReadOnly Tests As String()() = {
        New String() {"/labreportbun", "lab", "", "222", "", ""},
        New String() {"/labreporttg", "lab", "", "039", "", ""},
        New String() {"/labreportldl", "lab", "", "037", "", ""},
        New String() {"/labreporthct", "lab", "", "002", "050", "HCT"},
        New String() {"/labreportmcv", "lab", "", "229", "050", "MCV"},
        New String() {"/labreportdcip", "lab", "", "126", "", ""},
        New String() {"/labreportabo", "lab", "", "076", "", ""},
        New String() {"/labreportrh", "lab", "", "077", "", ""},
        New String() {"/labreportag", "lab", "", "070", "", ""},
        New String() {"/labreportvdrl", "lab", "", "061", "", ""},
        New String() {"/labreporthba", "lab", "", "225", "", ""},
        New String() {"/showrh", "rh", "", "077", "", ""},
        New String() {"/updatetableabo", "anc", "ABO", "076", "", ""},
        New String() {"/updatetablerh", "anc", "RH", "077", "", ""},
        New String() {"/updatetablehct", "anc", "HCT", "002", "050", "HCT"},
        New String() {"/updatetablemcv", "anc", "MCV", "229", "050", "MCV"},
        New String() {"/updatetablemch", "anc", "MCH", "230", "050", "MCH"},
        New String() {"/updatetabledcip", "anc", "DCIP", "126", "", ""},
        New String() {"/updatetablevdrl", "anc", "VDRL", "061", "", ""},
        New String() {"/updatetablehbsag", "anc", "HBsAg", "070", "", ""},
        New String() {"/updatehivab", "anc", "AntiHIV", "071", "", ""},
        New String() {"/updatetablebun", "ncd", "BUN", "222", "", ""},
        New String() {"/updatetabletg", "ncd", "TG", "039", "", ""},
        New String() {"/updatetablelcholncd", "ncd", "LDL", "037", "", ""},
        New String() {"/updatetablehba1c", "ncd", "HbA1c", "225", "", ""},
        New String() {"/updatetablegfr", "ncd", "eGFR", "011", "010", "eGFR"},
        New String() {"/updatetablecr", "pcc", "Cr", "504", "", ""},
        New String() {"/updatetablehchol", "pcc", "HDL", "507", "", ""},
        New String() {"/updatetablelchol", "pcc", "LDL", "508", "", ""},
        New String() {"/updatetabletchol", "pcc", "Cholesterol", "506", "", ""},
        New String() {"/updatetabletgpcc", "pcc", "TG", "509", "", ""},
        New String() {"/updatetablehba1cpcc", "pcc", "HbA1c", "503", "", ""},
        New String() {"/updatetableuric", "pcc", "Uric", "510", "", ""},
        New String() {"/updatetablefbs", "pcc", "FBS", "502", "", ""},
        New String() {"/updatetablecl", "pcc", "Cl", "513", "", ""},
        New String() {"/updatetableco2", "pcc", "CO2", "514", "", ""},
        New String() {"/updatetablegap", "pcc", "AnionGap", "515", "", ""},
        New String() {"/updatetablek", "pcc", "K", "512", "", ""},
        New String() {"/updatetablena", "pcc", "Na", "511", "", ""},
        New String() {"/updatetablestool", "stool", "Stool", "300", "", ""}}

    ' The chains: name, typelab of the orders that put a visit in the report, visit columns kept.
    Private ReadOnly Chains As String()() = {
        New String() {"anc", "1", "ga"},
        New String() {"ncd", "0", "bw,height"},
        New String() {"pcc", "p", ""},
        New String() {"stool", "2", ""}}

    ' The items of the PCC CBC order (labcode 501) shown by /showcbcpcc.
    Private ReadOnly CbcItems As String() = {"WBC", "RBC", "Hb", "HCT", "MCV", "MCH", "MCHC", "PLT"}
    Private Const CbcCode As String = "501"

    ' Orders sent in [@p0, @p1] with their visit, patient, lab and unit; UNIT narrows to unit @p2.
    Private Const FROM_ORDERS As String = " FROM lbbk b JOIN ovst o ON o.vn = b.vn LEFT JOIN patient p ON p.hn = o.hn" &
        " LEFT JOIN lab l ON l.labcode = b.labcode LEFT JOIN pcu u ON u.pcucode = o.pcucode WHERE b.senddate BETWEEN @p0 AND @p1"
    Private Const UNIT As String = " AND o.pcucode = @p2"
    Private Const PERSON As String = "o.hn, p.cid, p.pname || p.fname || ' ' || p.lname AS name, " &
        "(strftime('%Y', o.vstdttm) - strftime('%Y', p.brthdate)) - (strftime('%m-%d', o.vstdttm) < strftime('%m-%d', p.brthdate)) AS age"
    ' The result row of order b for a test: @pN = labcode, @pN+1 = panel labcode, @pN+2 = panel item.
    Private Function Pick(n As Integer) As String
        Return String.Format("(b.labcode = @p{0} OR (b.labcode = @p{1} AND r.item = @p{2} COLLATE NOCASE))", n, n + 1, n + 2)
    End Function

    Private Function Nz(s As String) As Object
        Return If(String.IsNullOrEmpty(s), Nothing, s)
    End Function

    Private Function Ok(done As Boolean) As String
        Return If(done, "{""ok"":true}", "{""ok"":false}")
    End Function

    Private Function TableExists(name As String) As Boolean
        Return Query("SELECT 1 FROM sqlite_master WHERE type = 'table' AND name = @p0", name).Rows.Count > 0
    End Function

    Public Function Handle(method As String, path As String, q As System.Collections.Specialized.NameValueCollection, body As Newtonsoft.Json.Linq.JObject) As String
        Dim d1 = q("strdate"), d2 = q("stpdate"), unitcode = q("pcucode")
        Select Case path
            Case "/loadlabname"
                Dim t As DataTable = Nothing
                For Each e In Tests.Where(Function(x) x(1) = "lab")
                    Dim one = Query("SELECT labname, labcode FROM lab WHERE labcode = @p0", e(3))
                    If t Is Nothing Then t = one Else t.Merge(one)
                Next
                Return ToJson(t)
            Case "/showlabpcu", "/showlabadmin"
                Dim admin = path = "/showlabadmin"
                Return ToJson(Query("SELECT " & If(admin, "COALESCE(o.pcucode, '') AS pcucode, COALESCE(u.pcuname, '') AS pcuname, ", "") & "b.senddate, b.sendtime, b.ln, " & PERSON &
                    ", b.labcode, COALESCE(l.labname, '') AS labname" & FROM_ORDERS & If(admin, "", UNIT) & " ORDER BY b.senddate, b.sendtime, b.ln", d1, d2, unitcode))
            Case "/labreporttest"
                Return ToJson(Query("SELECT b.labcode, COALESCE(l.labname, '') AS labname, COUNT(*) AS total" & FROM_ORDERS &
                    " GROUP BY b.labcode ORDER BY b.labcode", d1, d2))
            Case "/showcbcpcc", "/showcbcpccadmin"
                Dim admin = path = "/showcbcpccadmin"
                Dim cols = String.Concat(CbcItems.Select(Function(it, i) String.Format(
                    ", COALESCE((SELECT r.result FROM labresult r WHERE r.ln = b.ln AND r.item = @p{0} COLLATE NOCASE ORDER BY r.rowid LIMIT 1), '') AS {1}", i + 4, it)))
                Dim args As New List(Of Object) From {d1, d2, unitcode, CbcCode}
                args.AddRange(CbcItems)
                Return ToJson(Query("SELECT " & If(admin, "COALESCE(u.pcuname, '') AS pcuname, ", "") & "b.ln, " & PERSON & ", b.senddate" & cols & FROM_ORDERS &
                    If(admin, "", UNIT) & " AND b.labcode = @p3 ORDER BY b.senddate, b.ln", args.ToArray()))
        End Select

        Dim entry = Tests.FirstOrDefault(Function(x) x(0) = path)
        If entry IsNot Nothing AndAlso (entry(1) = "lab" OrElse entry(1) = "rh") Then
            ' One row per order of the test (or of its panel) from the unit in the range.
            Return ToJson(Query("SELECT b.ln, " & PERSON & ", b.senddate, COALESCE(l.labname, b.labcode) AS labname, COALESCE((SELECT r.result FROM labresult r WHERE r.ln = b.ln AND " &
                Pick(3) & " ORDER BY r.rowid LIMIT 1), '') AS result" & FROM_ORDERS & UNIT & " AND (b.labcode = @p3 OR b.labcode = @p4)" &
                " ORDER BY b.senddate, b.ln", d1, d2, unitcode, entry(3), Nz(entry(4)), Nz(entry(5))))
        End If
        If entry IsNot Nothing Then
            ' A chain update: each visit row gets its latest stored result of the test.
            Dim table = "report_" & entry(1)
            If Not TableExists(table) Then Return Ok(False)
            Exec("UPDATE " & table & " SET " & entry(2) & " = (SELECT r.result FROM lbbk b JOIN labresult r ON r.ln = b.ln WHERE b.vn = " &
                table & ".vn AND " & Pick(0) & " ORDER BY b.ln DESC, r.rowid LIMIT 1)", entry(3), Nz(entry(4)), Nz(entry(5)))
            Return Ok(True)
        End If

        For Each c In Chains
            Dim table = "report_" & c(0)
            Dim extra = c(2).Split(","c, StringSplitOptions.RemoveEmptyEntries)
            Dim cols = Tests.Where(Function(x) x(1) = c(0)).Select(Function(x) x(2)).ToArray()
            Select Case path
                Case "/createtable" & c(0)
                    Exec("DROP TABLE IF EXISTS " & table)
                    Exec("CREATE TABLE " & table & "(vn INTEGER PRIMARY KEY, pcucode TEXT, hn TEXT, cid TEXT, name TEXT, age INTEGER, senddate TEXT" &
                        String.Concat(extra.Concat(cols).Select(Function(x) ", " & x & " TEXT")) & ")")
                    Return Ok(True)
                Case "/inserttable" & c(0)
                    ' One row per visit of the unit with orders of this kind sent in the range.
                    If Not TableExists(table) Then Return Ok(False)
                    Exec("INSERT INTO " & table & "(vn, pcucode, hn, cid, name, age, senddate" & String.Concat(extra.Select(Function(x) ", " & x)) &
                        ") SELECT o.vn, o.pcucode, " & PERSON & ", MIN(b.senddate)" & String.Concat(extra.Select(Function(x) ", o." & x)) &
                        FROM_ORDERS & UNIT & " AND l.typelab = @p3 GROUP BY o.vn",
                        CStr(body("datestr")), CStr(body("datestp")), CStr(body("pcucode")), c(1))
                    Return Ok(True)
                Case "/show" & c(0), "/show" & c(0) & "admin"
                    If Not TableExists(table) Then Return "[]"
                    Return ToJson(Query("SELECT vn, hn, cid, name, age" & String.Concat(extra.Select(Function(x) $", COALESCE({x}, '') AS {x}")) & ", senddate" &
                        String.Concat(cols.Select(Function(x) $", COALESCE({x}, '') AS {x}")) & " FROM " & table &
                        " WHERE pcucode = @p0 AND senddate BETWEEN @p1 AND @p2 ORDER BY senddate, vn", unitcode, d1, d2))
                Case "/deletetable" & c(0)
                    Exec("DROP TABLE IF EXISTS " & table)
                    Return Ok(True)
            End Select
        Next
        Return Nothing
    End Function
End Module
