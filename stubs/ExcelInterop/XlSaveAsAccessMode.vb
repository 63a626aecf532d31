' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: the access mode that callers pass to SaveAs. The values are those Excel documents. A
' file written here is the same whatever the mode.

Public Enum XlSaveAsAccessMode
    xlNoChange = 1
    xlShared = 2
    xlExclusive = 3
End Enum
