' Program.vb - a stand-in for the lab web service that lablinkgate.exe, pcc.exe and
' updatelablinkgate.exe call, written for this project from the callers' code (see API.md).
' Run: dotnet labserver.dll [--port 8210] [--db labserver.db] [--uploads uploads]
Public Module Program
    Private uploadsRoot As String

    ' A request the server cannot take (bad JSON body, bad date): answered 400 with its message.
    Public Class BadRequest
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ' Person columns by position: 0 title, 1 HN, 2 CID, 3 first name, 4 last name,
    ' 5 coverage name, 6 coverage code, 7 sex (1 male, 2 female), 8 age in whole years today.
    Private Const Age As String = "COALESCE(CAST(strftime('%Y', 'now', 'localtime') AS INTEGER) - CAST(strftime('%Y', p.brthdate) AS INTEGER)" &
        " - (strftime('%m-%d', 'now', 'localtime') < strftime('%m-%d', p.brthdate)), '') AS age"
    Private Const PersonHead As String = "SELECT p.pname, p.hn, p.cid, p.fname, p.lname, COALESCE(t.name, '') AS pttypename, "
    Private Const PersonSql As String = PersonHead & "p.pttype, p.male, " & Age &
        " FROM patient p LEFT JOIN pttype t ON t.pttype = p.pttype"
    ' A visit: the person columns (coverage of the visit), 9 bw, 10 height, 11 visit time HH:mm:ss,
    ' 12 VN, 13 visit date-time in ISO-8601 UTC (the stored Thai wall clock less 7 hours).
    Private Const VisitSql As String = PersonHead & "o.pttype, p.male, " & Age &
        ", COALESCE(o.bw, '') AS bw, COALESCE(o.height, '') AS height, strftime('%H:%M:%S', o.vstdttm) AS vsttime, o.vn," &
        " strftime('%Y-%m-%dT%H:%M:%SZ', o.vstdttm, '-7 hours') AS vstdttm" &
        " FROM ovst o JOIN patient p ON p.hn = o.hn LEFT JOIN pttype t ON t.pttype = o.pttype"

    ' GET lists: path -> SQL, then the query keys that fill @p0, @p1, ... (":dt" = a date-time to normalize).
    Private ReadOnly Lists As New Dictionary(Of String, String()) From {
        {"/pcucode", {"SELECT u.pcucode, COALESCE(c.pcuname, '') AS pcuname FROM users u LEFT JOIN pcu c ON c.pcucode = u.pcucode WHERE u.userid = @p0", "userid"}},
        {"/loadversion", {"SELECT value AS version FROM setting WHERE name = 'version'"}},
        {"/loadpcucode", {"SELECT pcucode, pcuname FROM pcu WHERE pcucode <> 'admin' ORDER BY pcucode"}},
        {"/pttypelist", {"SELECT value FROM setting WHERE name = @p0", "pttype"}},
        {"/personhihn", {PersonSql & " WHERE p.hn = @p0", "hn"}},
        {"/personhicid", {PersonSql & " WHERE p.cid = @p0", "cid"}},
        {"/personovsthn", {VisitSql & " WHERE o.hn = @p0 AND o.vstdttm = @p1 ORDER BY o.vn DESC LIMIT 1", "hn", "vstdttm:dt"}},
        {"/personovsthnlab", {VisitSql & " WHERE o.hn = @p0 ORDER BY o.vstdttm DESC, o.vn DESC LIMIT 1", "hn"}},
        {"/personovstcidlab", {VisitSql & " WHERE p.cid = @p0 ORDER BY o.vstdttm DESC, o.vn DESC LIMIT 1", "cid"}},
        {"/listsendlab", {"SELECT b.ln, b.senddate, b.sendtime, b.labcode, COALESCE(l.labname, '') AS labname FROM lbbk b" &
            " JOIN ovst o ON o.vn = b.vn LEFT JOIN lab l ON l.labcode = b.labcode WHERE b.hn = @p0 AND o.pcucode = @p1 ORDER BY b.ln DESC", "hn", "pcucode"}},
        {"/labname", {"SELECT labcode, labname FROM lab WHERE typelab = @p1 AND instr(lower(labname), lower(@p0)) > 0 ORDER BY labcode", "labname", "typelab"}},
        {"/labroutein", {"SELECT l.labcode, l.labname FROM labroutein r JOIN lab l ON l.labcode = r.labcode WHERE r.typelab = @p0 ORDER BY r.rowid", "typelab"}},
        {"/getvisitlab", {"SELECT b.ln, b.senddate, COALESCE(l.labname, b.labcode) AS labname FROM lbbk b LEFT JOIN lab l ON l.labcode = b.labcode" &
            " WHERE b.hn = @p0 ORDER BY b.ln DESC", "hn"}},
        {"/getvisitlabdetail", {"SELECT item, result FROM labresult WHERE ln = @p0 ORDER BY rowid", "ln"}}
    }

    ' POST statements: path -> SQL, then the body keys that fill @p0, @p1, ...; reply {"ok": a row changed}.
    Private ReadOnly Posts As New Dictionary(Of String, String()) From {
        {"/registerlab", {"UPDATE ovst SET pcucode = @p0, userid = @p1 WHERE vn = @p2", "pcucode", "userid", "vn"}},
        {"/registeroday", {"INSERT INTO oday(tablename, vn, hn, fname, lname, male, age, pttype, vsttime) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
            "tablename", "vn", "hn", "fname", "lname", "male", "age", "pttype", "vsttime"}},
        {"/bwheight", {"UPDATE ovst SET bw = @p0, height = @p1 WHERE vn = @p2", "bw", "height", "vn"}},
        {"/updatelabtype", {"UPDATE ovst SET labtype = @p0 WHERE vn = @p1", "labtype", "vn"}},
        {"/updatega", {"UPDATE ovst SET ga = @p0 WHERE vn = @p1", "ga", "vn"}},
        {"/updatepttype", {"UPDATE ovst SET pttype = @p0 WHERE vn = @p1", "pttype", "vn"}}
    }

    Public Function Main(args As String()) As Integer
        Dim port = 8210, dbFile = "labserver.db", uploads = "uploads"
        Try
            For i = 0 To args.Length - 1 Step 2
                Dim v = args(i + 1)
                Select Case args(i)
                    Case "--port" : port = Integer.Parse(v, CultureInfo.InvariantCulture)
                    Case "--db" : dbFile = v
                    Case "--uploads" : uploads = v
                    Case Else : Throw New ArgumentException(args(i))
                End Select
            Next
        Catch ex As Exception
            Console.Error.WriteLine("usage: dotnet labserver.dll [--port 8210] [--db labserver.db] [--uploads DIR]")
            Return 2
        End Try
        uploadsRoot = Path.GetFullPath(uploads)
        Store.Open(Path.GetFullPath(dbFile))
        ' Kestrel rather than HttpListener: Mono's HttpWebRequest sends a POST without a body with
        ' no Content-Length, which HttpListener refuses (411) before the call is served.
        Dim builder = WebApplication.CreateBuilder()
        builder.Logging.ClearProviders()
        builder.WebHost.UseUrls($"http://localhost:{port}")
        Dim app = builder.Build()
        app.Run(AddressOf Serve)
        Console.WriteLine($"labserver on http://localhost:{port}/ db {Path.GetFullPath(dbFile)} uploads {uploadsRoot}")
        app.Run()
        Return 0
    End Function

    ' Replies go out chunked (no Content-Length): Mono's HttpWebRequest frees its connection only
    ' at the end of such a body, and the programs do not close their responses.
    Private Async Function Serve(ctx As HttpContext) As Task
        Dim req = ctx.Request, res = ctx.Response
        Dim status = 200, reply As String, bytes As Byte()
        Dim text = Await New StreamReader(req.Body, Encoding.UTF8).ReadToEndAsync()
        Dim rawPath = req.Path.Value
        SyncLock uploadsRoot
            Try
                Const Files = "/scanchart/uploads/"
                If rawPath.StartsWith(Files, StringComparison.OrdinalIgnoreCase) Then
                    bytes = ReadFile(rawPath.Substring(Files.Length))
                    status = If(bytes Is Nothing, 404, 200)
                    reply = ErrorJson("no such file: " & rawPath.Substring(Files.Length))
                Else
                    Dim path = rawPath.ToLowerInvariant()
                    Dim q = System.Web.HttpUtility.ParseQueryString(req.QueryString.Value)
                    Dim body = ReadBody(text)
                    reply = Route(req.Method, path, q, body)
                    If reply Is Nothing Then reply = Reports.Handle(req.Method, path, q, body)
                    If reply Is Nothing Then
                        status = 404
                        reply = ErrorJson($"no such call: {req.Method} {path}")
                    End If
                End If
            Catch ex As BadRequest
                status = 400
                reply = ErrorJson(ex.Message)
            Catch ex As Exception
                status = 500
                reply = ErrorJson(ex.Message)
                Console.Error.WriteLine(ex.ToString())
            End Try
        End SyncLock
        res.StatusCode = status
        If status = 200 AndAlso bytes IsNot Nothing Then
            res.ContentType = "application/octet-stream"
        Else
            res.ContentType = "application/json; charset=utf-8"
            bytes = Encoding.UTF8.GetBytes(reply)
        End If
        Await res.Body.WriteAsync(bytes, 0, bytes.Length)
        Console.WriteLine($"{req.Method} {rawPath}{req.QueryString} -> {status}")
    End Function

    Private Function ErrorJson(message As String) As String
        Return New JObject From {{"error", message}}.ToString(Formatting.None)
    End Function

    Private Function Ok(done As Boolean, Optional key As String = Nothing, Optional value As Object = Nothing) As String
        Dim o As New JObject From {{"ok", done}}
        If key IsNot Nothing Then o(key) = JToken.FromObject(value)
        Return o.ToString(Formatting.None)
    End Function

    ' The JSON object of a POST (an empty one when there is no body); anything else is a 400.
    Private Function ReadBody(text As String) As JObject
        If text.Trim() = "" Then Return New JObject()
        Try
            Using jr As New JsonTextReader(New StringReader(text)) With {.DateParseHandling = DateParseHandling.None}
                Dim tok = JToken.ReadFrom(jr)
                If jr.Read() Then Throw New BadRequest("the request body has text after its JSON object")
                If tok.Type <> JTokenType.Object Then Throw New BadRequest("the request body is not a JSON object")
                Return CType(tok, JObject)
            End Using
        Catch ex As JsonReaderException
            Throw New BadRequest("the request body is not valid JSON: " & ex.Message)
        End Try
    End Function

    ' A body value as text ("" when missing or null).
    Private Function S(body As JObject, key As String) As String
        Dim t = body(key)
        If t Is Nothing OrElse t.Type = JTokenType.Null Then Return ""
        If TypeOf t IsNot JValue Then Throw New BadRequest($"""{key}"" must be a plain value")
        Return Convert.ToString(CType(t, JValue).Value, CultureInfo.InvariantCulture)
    End Function

    ' 'yyyy/MM/dd HH:mm:ss' (or with dashes) -> 'yyyy-MM-dd HH:mm:ss'; Nothing when it is not one.
    Private Function NormDateTime(s As String) As String
        Dim d As Date
        If Date.TryParseExact(s.Trim(), {"yyyy/MM/dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss", "yyyy/M/d H:mm:ss", "yyyy-M-d H:mm:ss"},
                              CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        Return Nothing
    End Function

    Private Function NormDate(s As String) As String
        Dim d As Date
        If Date.TryParseExact(s.Trim(), {"yyyy/MM/dd", "yyyy-MM-dd", "yyyy/M/d", "yyyy-M-d"},
                              CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Return Nothing
    End Function

    Private Function Route(method As String, path As String, q As System.Collections.Specialized.NameValueCollection, body As JObject) As String
        Dim spec As String() = Nothing
        If method = "GET" AndAlso Lists.TryGetValue(path, spec) Then
            Dim vals = spec.Skip(1).Select(Function(k)
                                               Dim v = If(q(k.Split(":"c)(0)), "")
                                               Return CObj(If(k.EndsWith(":dt"), If(NormDateTime(v), v), v))
                                           End Function).ToArray()
            Return Store.ToJson(Store.Query(spec(0), vals))
        End If
        If method <> "POST" Then Return Nothing
        If Posts.TryGetValue(path, spec) Then
            Return Ok(Store.Exec(spec(0), spec.Skip(1).Select(Function(k) CObj(S(body, k))).ToArray()) > 0)
        End If
        Select Case path
            Case "/login"
                Dim known = Store.Query("SELECT 1 FROM users WHERE userid = @p0 AND password = @p1", S(body, "username"), S(body, "password")).Rows.Count > 0
                Dim token = If(known, Convert.ToHexString(Security.Cryptography.RandomNumberGenerator.GetBytes(24)).ToLowerInvariant(), "")
                Return New JObject From {{"token", token}}.ToString(Formatting.None)
            Case "/registercard"
                Dim pt = Store.Query("SELECT pttype FROM patient WHERE hn = @p0", S(body, "hn"))
                If pt.Rows.Count = 0 Then Return Ok(False)
                Dim vstdttm = NormDateTime(S(body, "vstdttm"))
                If vstdttm Is Nothing Then Throw New BadRequest("vstdttm must be 'yyyy/MM/dd HH:mm:ss', not '" & S(body, "vstdttm") & "'")
                Dim pttype = S(body, "pttype")
                If pttype = "" Then pttype = Convert.ToString(pt.Rows(0)(0))
                Store.Exec("INSERT INTO ovst(hn, vstdttm, cln, pttype, register, bw, height) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                           S(body, "hn"), vstdttm, S(body, "cln"), pttype, S(body, "register"), S(body, "bw"), S(body, "height"))
                Return Ok(True, "vn", Store.Query("SELECT last_insert_rowid()").Rows(0)(0))
            Case "/registerlbbk"
                ' The order goes on its visit: HN and visit time come from the stored visit (the
                ' send screens rebuild vstdttm from the UTC date, which can be a day off).
                Dim visit = Store.Query("SELECT hn, vstdttm, pttype FROM ovst WHERE vn = @p0", S(body, "vn"))
                If visit.Rows.Count = 0 OrElse S(body, "labcode") = "" Then Return Ok(False)
                Dim senddate = If(S(body, "senddate") = "", Date.Now.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), NormDate(S(body, "senddate")))
                If senddate Is Nothing Then Throw New BadRequest("senddate must be 'yyyy/MM/dd', not '" & S(body, "senddate") & "'")
                Dim sendtime = If(S(body, "sendtime") = "", Date.Now.ToString("HHmm", CultureInfo.InvariantCulture), S(body, "sendtime"))
                Dim pttype = If(S(body, "pttype") = "", visit.Rows(0)("pttype"), S(body, "pttype"))
                Store.Exec("INSERT INTO lbbk(labcode, vn, hn, vstdttm, requestby, reportby, senddate, sendtime, pttype, labgroup)" &
                           " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                           S(body, "labcode"), S(body, "vn"), visit.Rows(0)("hn"), visit.Rows(0)("vstdttm"), S(body, "requestby"), S(body, "reportby"),
                           senddate, sendtime, pttype, S(body, "labgroup"))
                Return Ok(True, "ln", Store.Query("SELECT last_insert_rowid()").Rows(0)(0))
        End Select
        Return Nothing
    End Function

    ' The update file: a plain file name inside the uploads folder, nothing outside it; Nothing when missing.
    Private Function ReadFile(name As String) As Byte()
        Dim full = If(name = "" OrElse name.IndexOfAny({"/"c, "\"c, ChrW(0)}) >= 0, "", Path.GetFullPath(Path.Combine(uploadsRoot, name)))
        If full.StartsWith(uploadsRoot & Path.DirectorySeparatorChar, StringComparison.Ordinal) AndAlso File.Exists(full) Then Return File.ReadAllBytes(full)
        Return Nothing
    End Function
End Module
