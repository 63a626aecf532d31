' Keeps a CultureInfo and a pPcucode string as class-level state.
Imports System.Globalization
Public Class frmExportpap
    Dim _curCulture As CultureInfo
    Dim pPcucode As String
End Class
