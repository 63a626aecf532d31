' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: a worksheet, which keeps the values of its cells in memory until the workbook is saved.

''' <summary>One sheet of a workbook. Callers reach its cells as Cells(row, column).Value.</summary>
Public Class Worksheet

    ''' <summary>The last row and column a sheet has, as in Excel 2007 and later.</summary>
    Friend Const MaxRow As Integer = 1048576
    Friend Const MaxColumn As Integer = 16384

    Private ReadOnly _name As String
    Private ReadOnly _cells As Range
    ' Row number to (column number to value); only cells that hold something are kept.
    Private ReadOnly _rows As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))

    Friend Sub New(name As String)
        _name = name
        _cells = New Range(Me, 1, 1, True)
    End Sub

    Friend ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' All the cells of the sheet. Cells(row, column) is one cell, both numbers 1-based, so
    ''' Cells(1, 1) is A1.
    ''' </summary>
    Public ReadOnly Property Cells As Range
        Get
            Return _cells
        End Get
    End Property

    ''' <summary>The rows that hold at least one value, in order, each with its cells in order.</summary>
    Friend ReadOnly Property Rows As SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))
        Get
            Return _rows
        End Get
    End Property

    Friend Function GetValue(row As Integer, column As Integer) As Object
        Dim cellsOfRow As SortedDictionary(Of Integer, Object) = Nothing
        Dim value As Object = Nothing
        If _rows.TryGetValue(row, cellsOfRow) AndAlso cellsOfRow.TryGetValue(column, value) Then Return value
        Return Nothing
    End Function

    Friend Sub SetValue(row As Integer, column As Integer, value As Object)
        Dim stored = Normalize(value)
        Dim cellsOfRow As SortedDictionary(Of Integer, Object) = Nothing
        If stored Is Nothing Then
            If _rows.TryGetValue(row, cellsOfRow) Then
                cellsOfRow.Remove(column)
                If cellsOfRow.Count = 0 Then _rows.Remove(row)
            End If
            Return
        End If
        If Not _rows.TryGetValue(row, cellsOfRow) Then
            cellsOfRow = New SortedDictionary(Of Integer, Object)
            _rows.Add(row, cellsOfRow)
        End If
        cellsOfRow(column) = stored
    End Sub

    ''' <summary>
    ''' What a cell keeps for a value given to it, as Excel would hold it: Nothing (an empty cell) for
    ''' Nothing, DBNull and the empty string; a Double for any number; Boolean and Date as they are;
    ''' a String for a string (kept as text even when it looks like a number) and for anything else
    ''' (its ToString()).
    ''' </summary>
    Private Shared Function Normalize(value As Object) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.String
                Dim text = DirectCast(value, String)
                If text.Length = 0 Then Return Nothing
                Return text
            Case TypeCode.Char
                Return CStr(value)
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                 TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double,
                 TypeCode.Decimal
                Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Case TypeCode.Boolean, TypeCode.DateTime
                Return value
            Case Else
                Dim text = value.ToString()
                If String.IsNullOrEmpty(text) Then Return Nothing
                Return text
        End Select
    End Function

End Class
