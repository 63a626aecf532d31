Imports System.IO
Imports Newtonsoft.Json

Public Class frmListSend
    Dim _curCulture As Globalization.CultureInfo
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' The fixed en-US culture keeps the query dates Gregorian, whatever the machine's culture.
        ' A Thai culture would write 2020 as 2563.
        Dim strDate As String = dtpStr.Value.ToString("yyyy-MM-dd", New System.Globalization.CultureInfo("en-US"))
        Dim stpDate As String = dtpStp.Value.ToString("yyyy-MM-dd", New System.Globalization.CultureInfo("en-US"))
        If db.pcu_code = "admin" Then
            ' Each argument already carries its own "?name=" or "&name=" prefix, so argument order
            ' is the query order, e.g. "/showlabadmin?strdate=2020-01-01&stpdate=2020-01-31".
            ShowListAdmin("/showlabadmin?strdate=" + strDate, "&stpdate=" + stpDate)
        Else
            ' Other units send their user and unit code, so the service returns only that unit's
            ' list.
            ShowListSend("/showlabpcu?strdate=" + strDate, "&stpdate=" + stpDate, "&userid=" + db.user_token, "&pcucode=" + db.pcu_code)
        End If

    End Sub
    Public Sub ShowListSend(ByVal strdate As String, ByVal stpdate As String, ByVal userid As String, ByVal pcucode As String)
        Dim url As String = db.server_url + strdate + stpdate + userid + pcucode
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Try
            ' An HTTP error status raises WebException here, inside the Try block.
            Dim response As System.Net.WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, System.Net.HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            ' The JSON must be an array of objects. Column types are taken from the first object.
            Dim dt2 As DataTable = JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable))
            ' An empty result clears the grid and hides export, so export only runs when there are
            ' rows. A failed request or a JSON null, which gives Nothing, does the same in the
            ' Catch and shows the error.
            If dt2.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dt2
                ButtonX2.Visible = True
            Else
                DataGridViewX1.DataSource = Nothing
                ButtonX2.Visible = False
            End If
        Catch ex As Exception
            DataGridViewX1.DataSource = Nothing
            ButtonX2.Visible = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
        End Try

    End Sub
    ''' <summary>
    ''' Same as ShowListSend, but without user or unit filters.
    ''' </summary>
    Public Sub ShowListAdmin(ByVal strdate As String, ByVal stpdate As String)
        Dim url As String = db.server_url + strdate + stpdate
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Try
            Dim response As System.Net.WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, System.Net.HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim dt2 As DataTable = JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable))
            If dt2.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dt2
                ButtonX2.Visible = True
            Else
                DataGridViewX1.DataSource = Nothing
                ButtonX2.Visible = False
            End If
        Catch ex As Exception
            DataGridViewX1.DataSource = Nothing
            ButtonX2.Visible = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
        End Try

    End Sub

    Private Sub frmListSend_Load(sender As Object, e As EventArgs) Handles Me.Load
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")
    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    Public Sub ExportExcel()
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")
        ' The timestamp gives each export its own file, e.g.
        ' C:\ExportLab\listsend20200115143005.xlsx. Two exports in the same second share a name.
        Dim timestamp As String = DateTime.Now.ToString("yyyyMMddHHmmss")
        Dim path As String = "C:\ExportLab\listsend" & timestamp & ".xlsx"

        Dim oXL As Microsoft.Office.Interop.Excel.ApplicationClass = Nothing
        Try
            oXL = New Microsoft.Office.Interop.Excel.ApplicationClass  'สร้าง Instance ของ Excel Application เพื่อเรียกใช้งาน
        Catch ex As Exception

        End Try

        If oXL Is Nothing Then            'เช็กว่า ได้เรียกใช้งาน Excel ได้ไหม
            MessageBox.Show("Excel is not Install.")
        Else
            Dim missing As Object = System.Reflection.Missing.Value      'กำหนดค่าให้กับ ตัวแปร missing เพื่อเก็บค่าว่างๆ ไว้กำหนดค่าเริ่มต้นของตัวแปร
            Dim Wb As Microsoft.Office.Interop.Excel.Workbook = oXL.Workbooks.Add(missing)    'กำหนดค่าให้ตัวแปร Wb ให้สร้าง Workbook Object
            Dim Sh As Microsoft.Office.Interop.Excel.Worksheet 'สร้างตัวแปร ประเภท Worksheet ไว้เก็บ ข้อมูลชีตงาน

            Sh = Wb.Sheets("sheet1")  'กำหนดค่าให้แก่ Sh เมื่อตะกี้เราจะเรียก  ชื่อ Sheet1 ว่าอะไร

            Dim ColCount As Integer = DataGridViewX1.Columns.Count  'หาจำนวนคอลัมที่จะต้องกำหนดชื่อ

            For Each column In DataGridViewX1.Columns    ' สร้าง Loop ตามจำนวนคอลัมของ datatable
                'กำหนดค่า ชื่อ คอลัมที่บรรทัดแรกจากซ้ายไปขวา (column.Index+1) คือ คำสั่งเลื่อน เวียน จาก 0 ไป 1 แล้ว 2,3,4 ตามลำดับ ทำให้เซลร์ใน บรรทัดแรก ได้ชื่อคอลัมน์

                Sh.Cells(1, column.Index + 1).Value = column.Name
            Next

            ' Row 1 holds headers, so grid row i goes to Excel row i+2. AllowUserToAddRows is
            ' False, so Rows.Count has no blank new row.
            For i As Integer = 0 To DataGridViewX1.Rows.Count - 1 ' สร้าง  Loop จำนวนข้อมูล ตามจำนวนแถวของ Datatable
                For j As Integer = 0 To ColCount - 1                             'สร้าง Loop จำนวน คอลัมน์ typing ไว้ป้องกันค่า columcount ไม่ตรง ปกติเท่ากัน
                    Sh.Cells(i + 2, j + 1).Value = DataGridViewX1.Item(j, i).Value    'กำหนดค่าแก่เซลร์ โดยใช้ ค่าจากตัวแปร i
                Next j
            Next
            'เราจะใช้ตัวแรก โดยตัวที่ 2 คือ ค่า row ตัวที่ 3 ค่า คอลัมน์

            Try
                My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
                Wb.SaveAs(path, missing, missing, missing, missing, missing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, missing, missing, missing, missing, missing)  'บันทึกไฟล์
            Catch ex As Exception
                MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
                Exit Sub
            Finally
                Wb.Close(missing, missing, missing)    'ปิด Excel
                oXL.Quit() 'ยกเลิกการเรียกใช้ Excel
            End Try
            MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " + path, MsgBoxStyle.Information, "ผลการส่งออก")

        End If


    End Sub

End Class
