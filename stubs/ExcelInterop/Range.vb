' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: a range, which here is either all the cells of a sheet (Worksheet.Cells) or one cell
' (Cells(row, column)), whose Value is read and written.

''' <summary>All the cells of a sheet, or one cell of it.</summary>
Public Class Range

    Private ReadOnly _sheet As Worksheet
    Private ReadOnly _row As Integer
    Private ReadOnly _column As Integer
    Private ReadOnly _wholeSheet As Boolean

    Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, wholeSheet As Boolean)
        _sheet = sheet
        _row = row
        _column = column
        _wholeSheet = wholeSheet
    End Sub

    ''' <summary>
    ''' One cell, counted from the top left cell of this range, 1-based: on Worksheet.Cells,
    ''' Item(1, 1) is A1 and Item(2, 3) is C2. A row or column outside the sheet (0, for instance)
    ''' fails with a COMException as in Excel.
    ''' </summary>
    Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
        Get
            Dim row = CLng(_row) + ExcelArgs.ToIndex(RowIndex, "row") - 1
            Dim column = CLng(_column) + ExcelArgs.ToIndex(ColumnIndex, "column") - 1
            If row < 1 OrElse row > Worksheet.MaxRow OrElse column < 1 OrElse column > Worksheet.MaxColumn Then
                Throw New COMException("Cells(" & CStr(RowIndex) & ", " & CStr(ColumnIndex) & ") is outside the sheet: rows run from 1 to " & Worksheet.MaxRow & " and columns from 1 to " & Worksheet.MaxColumn & ".", ExcelArgs.ExcelError)
            End If
            Return New Range(_sheet, CInt(row), CInt(column), False)
        End Get
    End Property

    ''' <summary>
    ''' The value of the cell. Reading an empty cell gives Nothing; a number reads back as a Double.
    ''' Setting Nothing, DBNull or "" empties the cell; a number is kept as a number and a string as
    ''' text (see Worksheet.Normalize).
    ''' </summary>
    Public Property Value As Object
        Get
            RequireOneCell()
            Return _sheet.GetValue(_row, _column)
        End Get
        Set(value As Object)
            RequireOneCell()
            _sheet.SetValue(_row, _column, value)
        End Set
    End Property

    Private Sub RequireOneCell()
        If _wholeSheet Then
            Throw New NotSupportedException("This stand-in for Excel reads and writes Value one cell at a time: use Cells(row, column).Value.")
        End If
    End Sub

End Class
