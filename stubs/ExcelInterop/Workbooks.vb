' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: the Workbooks collection of an Application, where Add makes a new blank workbook.

''' <summary>The open workbooks of one Application.</summary>
Public Class Workbooks

    Private ReadOnly _open As New List(Of Workbook)

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Adds a new blank workbook with one empty sheet named "Sheet1". Callers pass
    ''' System.Reflection.Missing.Value (or Type.Missing) for Template; a template is not supported.
    ''' </summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        If Not ExcelArgs.IsMissing(Template) Then
            Throw New NotSupportedException("This stand-in for Excel adds blank workbooks only; a Template argument is not supported.")
        End If
        Dim book As New Workbook(Me)
        _open.Add(book)
        Return book
    End Function

    Friend Sub Remove(book As Workbook)
        _open.Remove(book)
    End Sub

    Friend Sub CloseAll()
        For Each book In _open.ToArray()
            book.Close()
        Next
    End Sub

End Class
