' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: a workbook, with its sheets, SaveAs (which writes the .xlsx file) and Close.

''' <summary>A workbook made by Workbooks.Add. It has one sheet, "Sheet1".</summary>
Public Class Workbook

    Private ReadOnly _owner As Workbooks
    Private ReadOnly _sheetList As New List(Of Worksheet)
    Private ReadOnly _sheets As Sheets
    Private _closed As Boolean

    Friend Sub New(owner As Workbooks)
        _owner = owner
        _sheetList.Add(New Worksheet("Sheet1"))
        _sheets = New Sheets(_sheetList)
    End Sub

    ''' <summary>The sheets of the workbook: Sheets("sheet1") or Sheets(1) is its only sheet.</summary>
    Public ReadOnly Property Sheets As Sheets
        Get
            RequireOpen()
            Return _sheets
        End Get
    End Property

    ''' <summary>
    ''' Writes the workbook to Filename as an .xlsx file, replacing a file already there. Like Excel,
    ''' it does not create a missing folder: when the file cannot be written (the folder does not
    ''' exist, for instance) it fails with a COMException whose InnerException is the IO error. The
    ''' path is used as given. Callers pass Missing for every other argument except AccessMode, which
    ''' does not change what is written; FileFormat, Password and WriteResPassword are not supported.
    ''' </summary>
    Public Sub SaveAs(Optional Filename As Object = Nothing,
                      Optional FileFormat As Object = Nothing,
                      Optional Password As Object = Nothing,
                      Optional WriteResPassword As Object = Nothing,
                      Optional ReadOnlyRecommended As Object = Nothing,
                      Optional CreateBackup As Object = Nothing,
                      Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange,
                      Optional ConflictResolution As Object = Nothing,
                      Optional AddToMru As Object = Nothing,
                      Optional TextCodepage As Object = Nothing,
                      Optional TextVisualLayout As Object = Nothing,
                      Optional Local As Object = Nothing)
        RequireOpen()
        If ExcelArgs.IsMissing(Filename) Then
            Throw New COMException("SaveAs needs a file name.", ExcelArgs.ExcelError)
        End If
        If Not ExcelArgs.IsMissing(FileFormat) OrElse Not ExcelArgs.IsMissing(Password) OrElse Not ExcelArgs.IsMissing(WriteResPassword) Then
            Throw New NotSupportedException("This stand-in for Excel saves plain .xlsx files only: FileFormat, Password and WriteResPassword are not supported.")
        End If
        Dim path = CStr(Filename)
        Dim content = XlsxWriter.Write(_sheetList)
        Try
            File.WriteAllBytes(path, content)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse
                                   TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
            Throw New COMException("Cannot save the workbook as '" & path & "': " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the workbook without saving it; a file written by SaveAs stays. After Close the
    ''' workbook can no longer be used. Callers pass Missing (or nothing) for the arguments; saving
    ''' on close (SaveChanges True) is not supported.
    ''' </summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing,
                     Optional Filename As Object = Nothing,
                     Optional RouteWorkbook As Object = Nothing)
        If _closed Then Return
        If Not ExcelArgs.IsMissing(SaveChanges) AndAlso CBool(SaveChanges) Then
            Throw New NotSupportedException("This stand-in for Excel does not save on Close: call SaveAs first.")
        End If
        _closed = True
        _owner.Remove(Me)
    End Sub

    Private Sub RequireOpen()
        If _closed Then
            Throw New COMException("The workbook has been closed.", ExcelArgs.ExcelError)
        End If
    End Sub

End Class
