' A small stand-in for the Excel interop assembly (Microsoft.Office.Interop.Excel), written for this
' project from its callers, the ExportExcel subs of 002_WindowsApp1: it keeps the cells of a new
' workbook's sheet and writes them to a real .xlsx file on SaveAs, through DocumentFormat.OpenXml.

Public Enum XlSaveAsAccessMode
    xlNoChange = 1
    xlShared = 2
    xlExclusive = 3
End Enum

Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks

    Public Sub Quit()
    End Sub
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Return New Workbook
    End Function
End Class

''' <summary>A new workbook: one sheet, Sheet1.</summary>
Public Class Workbook
    Private ReadOnly sheet As New Worksheet

    Public ReadOnly Property Sheets(Index As Object) As Worksheet
        Get
            Return sheet
        End Get
    End Property

    ''' <summary>Writes the sheet's cells to an .xlsx file; like Excel, it does not create a missing folder.</summary>
    Public Sub SaveAs(Filename As Object, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing,
                      Optional WriteResPassword As Object = Nothing, Optional ReadOnlyRecommended As Object = Nothing,
                      Optional CreateBackup As Object = Nothing, Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange,
                      Optional ConflictResolution As Object = Nothing, Optional AddToMru As Object = Nothing,
                      Optional TextCodepage As Object = Nothing, Optional TextVisualLayout As Object = Nothing, Optional Local As Object = Nothing)
        Using document = OxPackaging.SpreadsheetDocument.Create(CStr(Filename), Ox.SpreadsheetDocumentType.Workbook)
            Dim book = document.AddWorkbookPart()
            Dim part = book.AddNewPart(Of OxPackaging.WorksheetPart)()
            part.Worksheet = New OxSheet.Worksheet(sheet.ToSheetData())
            book.Workbook = New OxSheet.Workbook(New OxSheet.Sheets(New OxSheet.Sheet With {.Name = "Sheet1", .SheetId = 1UI, .Id = book.GetIdOfPart(part)}))
        End Using
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
    End Sub
End Class

Public Class Worksheet
    Private ReadOnly values As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))

    ''' <summary>One cell, 1-based: Cells(1, 1) is A1.</summary>
    Public ReadOnly Property Cells(RowIndex As Object, ColumnIndex As Object) As Range
        Get
            Return New Range(Me, CInt(RowIndex), CInt(ColumnIndex))
        End Get
    End Property

    Friend Function GetValue(row As Integer, column As Integer) As Object
        Dim cellsOfRow As SortedDictionary(Of Integer, Object) = Nothing
        If values.TryGetValue(row, cellsOfRow) AndAlso cellsOfRow.ContainsKey(column) Then Return cellsOfRow(column)
        Return Nothing
    End Function

    Friend Sub SetValue(row As Integer, column As Integer, value As Object)
        If Not values.ContainsKey(row) Then values.Add(row, New SortedDictionary(Of Integer, Object))
        values(row)(column) = value
    End Sub

    ''' <summary>The cells as sheet XML: numbers as numbers, other values as text, empty ones left out.</summary>
    Friend Function ToSheetData() As OxSheet.SheetData
        Dim data As New OxSheet.SheetData
        For Each row In values
            Dim xmlRow As New OxSheet.Row With {.RowIndex = CUInt(row.Key)}
            For Each cell In row.Value
                If cell.Value Is Nothing OrElse TypeOf cell.Value Is DBNull OrElse CStr(cell.Value) = "" Then Continue For
                Dim xmlCell As New OxSheet.Cell With {.CellReference = ColumnName(cell.Key) & row.Key}
                Select Case Type.GetTypeCode(cell.Value.GetType())
                    Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        xmlCell.CellValue = New OxSheet.CellValue(Convert.ToDouble(cell.Value).ToString("R", CultureInfo.InvariantCulture))
                    Case Else
                        xmlCell.DataType = OxSheet.CellValues.InlineString
                        xmlCell.InlineString = New OxSheet.InlineString(New OxSheet.Text(CStr(cell.Value)))
                End Select
                xmlRow.Append(xmlCell)
            Next
            data.Append(xmlRow)
        Next
        Return data
    End Function

    Private Shared Function ColumnName(column As Integer) As String
        Dim name = ""
        Do While column > 0
            name = ChrW(AscW("A"c) + (column - 1) Mod 26) & name
            column = (column - 1) \ 26
        Loop
        Return name
    End Function
End Class

Public Class Range
    Private ReadOnly sheet As Worksheet
    Private ReadOnly row As Integer
    Private ReadOnly column As Integer

    Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
        Me.sheet = sheet
        Me.row = row
        Me.column = column
    End Sub

    Public Property Value As Object
        Get
            Return sheet.GetValue(row, column)
        End Get
        Set(value As Object)
            sheet.SetValue(row, column, value)
        End Set
    End Property
End Class
