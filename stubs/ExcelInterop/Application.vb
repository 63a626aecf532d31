' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: the application object. Callers create it with New Application or New ApplicationClass,
' add a workbook through Workbooks, and call Quit at the end.

''' <summary>
''' Stands for a running Excel. Creating one starts nothing; it only holds the workbooks added to it.
''' </summary>
Public Class Application

    Private ReadOnly _workbooks As Workbooks

    Public Sub New()
        _workbooks = New Workbooks()
    End Sub

    ''' <summary>The workbooks open in this application.</summary>
    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return _workbooks
        End Get
    End Property

    ''' <summary>
    ''' Closes every workbook still open without saving it, as Excel does when told to quit with alerts
    ''' answered. A file already written by SaveAs stays on disk.
    ''' </summary>
    Public Sub Quit()
        _workbooks.CloseAll()
    End Sub

End Class

''' <summary>
''' The class name some callers create (New ApplicationClass()); it is the same as Application.
''' </summary>
Public Class ApplicationClass
    Inherits Application
End Class
