' Store.vb - the SQLite store of the stand-in for the lab web service, written for this project.
' One connection for the whole run; the server handles one request at a time.
Public Module Store
    Private conn As SqliteConnection

    ' Opens the db file; a new file gets schema.sql then seed.sql (both beside the dll).
    Public Sub Open(file As String)
        Dim isNew = Not System.IO.File.Exists(file)
        conn = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = file}.ToString())
        conn.Open()
        If Not isNew Then Return
        Try
            For Each name In {"schema.sql", "seed.sql"}
                Exec(System.IO.File.ReadAllText(Path.Combine(AppContext.BaseDirectory, name)))
            Next
        Catch
            conn.Close()
            SqliteConnection.ClearAllPools()
            System.IO.File.Delete(file)
            Throw
        End Try
    End Sub

    Private Function Cmd(sql As String, args() As Object) As SqliteCommand
        Dim c = conn.CreateCommand()
        c.CommandText = sql
        For i = 0 To args.Length - 1
            c.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
        Next
        Return c
    End Function

    ' Runs a query; the table keeps the column order and names of the SELECT.
    Public Function Query(sql As String, ParamArray args() As Object) As DataTable
        Dim t As New DataTable()
        Using c = Cmd(sql, args), r = c.ExecuteReader()
            For i = 0 To r.FieldCount - 1
                Dim name = r.GetName(i)
                While t.Columns.Contains(name)
                    name &= "_"
                End While
                t.Columns.Add(name, GetType(Object))
            Next
            While r.Read()
                Dim vals(r.FieldCount - 1) As Object
                r.GetValues(vals)
                t.Rows.Add(vals)
            End While
        End Using
        Return t
    End Function

    ' Runs a statement (or several); returns the rows changed.
    Public Function Exec(sql As String, ParamArray args() As Object) As Integer
        Using c = Cmd(sql, args)
            Return c.ExecuteNonQuery()
        End Using
    End Function

    ' A JSON array of flat objects, [] when the table is empty.
    Public Function ToJson(t As DataTable) As String
        Return JsonConvert.SerializeObject(t)
    End Function
End Module
