' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: helpers for the optional arguments callers leave out and for the errors Excel reports.

Friend Module ExcelArgs

    ''' <summary>The HRESULT Excel gives for most failed calls through interop.</summary>
    Friend Const ExcelError As Integer = &H800A03EC

    ''' <summary>The HRESULT for an index that names no member of a collection.</summary>
    Friend Const BadIndex As Integer = &H8002000B

    ''' <summary>
    ''' True when an optional argument was left out: Nothing, or Missing.Value (which is also what
    ''' Type.Missing holds).
    ''' </summary>
    Friend Function IsMissing(value As Object) As Boolean
        Return value Is Nothing OrElse TypeOf value Is System.Reflection.Missing
    End Function

    ''' <summary>
    ''' Reads a 1-based row or column number passed as any whole number (callers pass Integer, or
    ''' Object from late-bound arithmetic).
    ''' </summary>
    Friend Function ToIndex(value As Object, what As String) As Integer
        If IsMissing(value) OrElse TypeOf value Is DBNull Then
            Throw New COMException("The " & what & " number is missing.", ExcelError)
        End If
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                 TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double,
                 TypeCode.Decimal
                Dim d As Double = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                If d <> Math.Floor(d) OrElse d < Integer.MinValue OrElse d > Integer.MaxValue Then
                    Throw New COMException("The " & what & " number " & d.ToString(CultureInfo.InvariantCulture) & " is not a whole number.", ExcelError)
                End If
                Return CInt(d)
            Case Else
                Throw New COMException("The " & what & " must be given as a number, not " & value.GetType().Name & ".", ExcelError)
        End Select
    End Function

End Module
