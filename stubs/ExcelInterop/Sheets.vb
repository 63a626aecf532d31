' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: the sheets of a workbook, looked up as Sheets("sheet1") or Sheets(1).

''' <summary>The sheets of one workbook.</summary>
Public Class Sheets

    Private ReadOnly _list As List(Of Worksheet)

    Friend Sub New(list As List(Of Worksheet))
        _list = list
    End Sub

    ''' <summary>
    ''' The sheet with the given name, compared without regard to case as Excel does (so "sheet1"
    ''' finds "Sheet1"), or at the given 1-based position. Fails with a COMException when there is no
    ''' such sheet.
    ''' </summary>
    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            Dim name = TryCast(Index, String)
            If name IsNot Nothing Then
                For Each sheet In _list
                    If String.Equals(sheet.Name, name, StringComparison.OrdinalIgnoreCase) Then Return sheet
                Next
                Throw New COMException("There is no sheet named """ & name & """.", ExcelArgs.BadIndex)
            End If
            Dim position = ExcelArgs.ToIndex(Index, "sheet")
            If position < 1 OrElse position > _list.Count Then
                Throw New COMException("There is no sheet at position " & position & ".", ExcelArgs.BadIndex)
            End If
            Return _list(position - 1)
        End Get
    End Property

End Class
