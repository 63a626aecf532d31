' Shows a patient's lab visits and the results of the one selected. On load, the patient number in
' db.pHn is sent to the server, and the returned visit list fills the first grid. Clicking a row,
' or releasing a key in that grid, reads the LN from the selected row. That LN is used to fetch
' the test values into the second grid. Both requests use db.server_url and db.jwt_token, and both
' report back through the shared pLn field.
Imports System.IO
Imports System.Net
Imports DevComponents.DotNetBar
Imports Newtonsoft.Json
Public Class frmShowLab
    ''' <summary>
    ''' LN of the current lab visit: first set from the first visit row, then replaced on each row
    ''' selection.
    ''' </summary>
    Dim pLn As String

    Private Sub frmShowLab_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The detail panel stays hidden until a row with a non-empty LN is selected.
        GroupPanel2.Visible = False
        ' With no patient number there is nothing to query, so the form closes during load.
        If db.pHn = "" Then
            Me.Close()
        Else

            GetVisitLab(db.pHn)

        End If
    End Sub
    Public Sub GetVisitLab(hn As String)

        Dim link As String = db.server_url & "/getvisitlab?hn=" + hn
        Dim request As WebRequest = WebRequest.Create(link)
        request.Method = "GET"
        request.ContentType = "application/json"
        ' The session's JWT goes in as a bearer token. The body must be a JSON array of objects,
        ' which Json.NET turns into DataTable rows.
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Try
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim data As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            ' Later code addresses columns 0 to 2 by position, so the server's field order sets
            ' which column is LN, date and test name.
            If data.Rows.Count > 0 Then
                GroupPanel1.Visible = True
                Me.pLn = data.Rows(0).Item(0).ToString
                With DataGridViewX1
                    .Focus()
                    .DataSource = data
                    .Font = New Drawing.Font("th sarabunpsk", 16, FontStyle.Bold)
                    .Columns(0).HeaderText = "LN"
                    .Columns(1).HeaderText = "วันที่"
                    .Columns(2).HeaderText = "ชื่อ Test"
                    ' Column 0 holds the LN and is kept in the grid, hidden, because the
                    ' selection handlers read the LN from cell 0 of the selected row.
                    .Columns(0).Visible = False
                    .Columns(1).Width = 130
                    .Columns(2).Width = 280

                End With
            Else
                ' An empty result unbinds the grid so no earlier rows stay visible.
                DataGridViewX1.DataSource = Nothing
            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub frmShowLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Asc returns the character code, so Escape (27) matches Keys.Escape, which has the same
        ' value.
        If Asc(e.KeyChar) = Keys.Escape Then
            Me.Close()
        ElseIf Asc(e.KeyChar) = Keys.Space Then

        End If
    End Sub

    Private Sub DataGridViewX1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentClick

    End Sub

    Private Sub DataGridViewX1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellClick
        ' SelectedRows is empty unless whole rows are selected, and the handler then leaves the
        ' detail pane as it is.
        If DataGridViewX1.SelectedRows.Count = 0 Then Exit Sub
        pLn = Convert.ToString(DataGridViewX1.SelectedRows(0).Cells.Item(0).Value)
        ' Convert.ToString turns Nothing or DBNull into "", so a blank LN cell hides the detail
        ' panel instead of querying.
        If pLn = "" Then
            GroupPanel2.Visible = False

        Else
            GetVisitLabDetail(pLn)
            GroupPanel2.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Uses the same request-and-bind steps as GetVisitLab, but puts two columns (lab item, result)
    ''' into the second grid.
    ''' </summary>
    Public Sub GetVisitLabDetail(ln As String)

        Dim link As String = db.server_url & "/getvisitlabdetail?ln=" + ln
        Dim request As WebRequest = WebRequest.Create(link)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Try
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim data As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            If data.Rows.Count > 0 Then
                GroupPanel1.Visible = True
                Me.pLn = data.Rows(0).Item(0).ToString
                With DataGridViewX2
                    .Focus()
                    .DataSource = data
                    .Font = New Drawing.Font("th sarabunpsk", 16, FontStyle.Bold)
                    .Columns(0).HeaderText = "ค่า Lab"
                    .Columns(1).HeaderText = "ผลการตรวจ"
                    .Columns(0).Width = 100
                    .Columns(1).Width = 130

                End With
            Else
                DataGridViewX2.DataSource = Nothing
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Releasing an arrow key moves the selection first, so this repeats the CellClick logic and
    ''' keyboard browsing refreshes the details.
    ''' </summary>
    Private Sub DataGridViewX1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGridViewX1.KeyUp
        If DataGridViewX1.SelectedRows.Count = 0 Then Exit Sub
        pLn = Convert.ToString(DataGridViewX1.SelectedRows(0).Cells.Item(0).Value)
        If pLn = "" Then
            GroupPanel2.Visible = False

        Else
            GetVisitLabDetail(pLn)
            GroupPanel2.Visible = True

        End If
    End Sub
End Class
