' A small stand-in for Microsoft's Excel interop assembly (Microsoft.Office.Interop.Excel), written
' for this project from its callers, the ExportExcel subs of 002_WindowsApp1. It keeps cells in
' memory and writes an .xlsx file on Workbook.SaveAs, and has only the members those callers use.
'
' This file: turns the sheets of a workbook into the bytes of an .xlsx file, with the Open XML SDK
' (NuGet DocumentFormat.OpenXml; under Mono it packs the file with Mono's System.IO.Packaging).
' Each kept cell becomes a <c> element of xl/worksheets/sheetN.xml:
'   text    t="inlineStr", the text in <is><t>, escaped as ECMA-376 says (_xHHHH_);
'   number  no t, the Double in <v> written with the invariant culture ("R");
'   Boolean t="b", <v> 1 or 0;
'   date    no t, the Excel serial date in <v>, s="1" (date format 14) or, with a time of day,
'           s="2" (format 22); a date before 1 March 1900 is written as text yyyy-MM-dd HH:mm:ss.

Friend Module XlsxWriter

    Private Const DateStyle As UInteger = 1UI
    Private Const DateTimeStyle As UInteger = 2UI

    Friend Function Write(sheets As IList(Of Worksheet)) As Byte()
        Using buffer As New MemoryStream()
            Using document = OxPackaging.SpreadsheetDocument.Create(buffer, Ox.SpreadsheetDocumentType.Workbook)
                Dim bookPart = document.AddWorkbookPart()
                Dim sheetEntries As New OxSheet.Sheets()
                bookPart.Workbook = New OxSheet.Workbook(sheetEntries)
                Dim stylesPart = bookPart.AddNewPart(Of OxPackaging.WorkbookStylesPart)()
                stylesPart.Stylesheet = MakeStylesheet()
                Dim number As UInteger = 1UI
                For Each sheet In sheets
                    Dim sheetPart = bookPart.AddNewPart(Of OxPackaging.WorksheetPart)()
                    sheetPart.Worksheet = New OxSheet.Worksheet(MakeSheetData(sheet))
                    sheetEntries.Append(New OxSheet.Sheet() With {
                        .Name = sheet.Name,
                        .SheetId = number,
                        .Id = bookPart.GetIdOfPart(sheetPart)})
                    number += 1UI
                Next
            End Using
            Return buffer.ToArray()
        End Using
    End Function

    Private Function MakeSheetData(sheet As Worksheet) As OxSheet.SheetData
        Dim data As New OxSheet.SheetData()
        For Each rowEntry In sheet.Rows
            Dim row As New OxSheet.Row() With {.RowIndex = CUInt(rowEntry.Key)}
            For Each cellEntry In rowEntry.Value
                row.Append(MakeCell(ColumnName(cellEntry.Key) & rowEntry.Key.ToString(CultureInfo.InvariantCulture), cellEntry.Value))
            Next
            data.Append(row)
        Next
        Return data
    End Function

    Private Function MakeCell(reference As String, value As Object) As OxSheet.Cell
        Dim cell As New OxSheet.Cell() With {.CellReference = reference}
        If TypeOf value Is Double Then
            Dim number = DirectCast(value, Double)
            If Double.IsNaN(number) OrElse Double.IsInfinity(number) Then
                Return TextCell(cell, number.ToString(CultureInfo.InvariantCulture))
            End If
            cell.CellValue = New OxSheet.CellValue(number.ToString("R", CultureInfo.InvariantCulture))
        ElseIf TypeOf value Is Boolean Then
            cell.DataType = OxSheet.CellValues.Boolean
            cell.CellValue = New OxSheet.CellValue(If(DirectCast(value, Boolean), "1", "0"))
        ElseIf TypeOf value Is Date Then
            Dim moment = DirectCast(value, Date)
            If moment < New Date(1900, 3, 1) Then
                Return TextCell(cell, moment.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture))
            End If
            cell.CellValue = New OxSheet.CellValue(moment.ToOADate().ToString("R", CultureInfo.InvariantCulture))
            cell.StyleIndex = If(moment.TimeOfDay = TimeSpan.Zero, DateStyle, DateTimeStyle)
        Else
            Return TextCell(cell, CStr(value))
        End If
        Return cell
    End Function

    Private Function TextCell(cell As OxSheet.Cell, text As String) As OxSheet.Cell
        cell.DataType = OxSheet.CellValues.InlineString
        cell.InlineString = New OxSheet.InlineString(
            New OxSheet.Text(EscapeText(text)) With {.Space = Ox.SpaceProcessingModeValues.Preserve})
        Return cell
    End Function

    ''' <summary>The letters of a 1-based column number: 1 is A, 26 is Z, 27 is AA.</summary>
    Friend Function ColumnName(column As Integer) As String
        Dim name As String = ""
        Dim n = column
        While n > 0
            Dim remainder = (n - 1) Mod 26
            name = ChrW(AscW("A"c) + remainder) & name
            n = (n - 1) \ 26
        End While
        Return name
    End Function

    ''' <summary>
    ''' Text as ECMA-376 stores it in a cell: a character XML cannot hold (a control character, a
    ''' lone surrogate) and a carriage return become _xHHHH_, and an underscore that would otherwise
    ''' start such an escape becomes _x005F_.
    ''' </summary>
    Friend Function EscapeText(text As String) As String
        Dim result As New StringBuilder(text.Length)
        Dim i = 0
        While i < text.Length
            Dim c = text(i)
            If Char.IsHighSurrogate(c) AndAlso i + 1 < text.Length AndAlso Char.IsLowSurrogate(text(i + 1)) Then
                result.Append(c).Append(text(i + 1))
                i += 2
                Continue While
            End If
            Dim code = AscW(c) And &HFFFF
            If code = &H5F AndAlso LooksLikeEscape(text, i) Then
                result.Append("_x005F_")
            ElseIf (code < &H20 AndAlso code <> 9 AndAlso code <> 10) OrElse code = &HFFFE OrElse code = &HFFFF OrElse Char.IsSurrogate(c) Then
                result.Append("_x").Append(code.ToString("X4", CultureInfo.InvariantCulture)).Append("_"c)
            Else
                result.Append(c)
            End If
            i += 1
        End While
        Return result.ToString()
    End Function

    Private Function LooksLikeEscape(text As String, start As Integer) As Boolean
        If start + 6 >= text.Length OrElse text(start + 1) <> "x"c OrElse text(start + 6) <> "_"c Then Return False
        For k = start + 2 To start + 5
            If Not Uri.IsHexDigit(text(k)) Then Return False
        Next
        Return True
    End Function

    Private Function MakeStylesheet() As OxSheet.Stylesheet
        Dim fonts As New OxSheet.Fonts(New OxSheet.Font(
            New OxSheet.FontSize() With {.Val = 11},
            New OxSheet.FontName() With {.Val = "Calibri"})) With {.Count = 1UI}
        Dim fills As New OxSheet.Fills(
            New OxSheet.Fill(New OxSheet.PatternFill() With {.PatternType = OxSheet.PatternValues.None}),
            New OxSheet.Fill(New OxSheet.PatternFill() With {.PatternType = OxSheet.PatternValues.Gray125})) With {.Count = 2UI}
        Dim borders As New OxSheet.Borders(New OxSheet.Border(
            New OxSheet.LeftBorder(), New OxSheet.RightBorder(), New OxSheet.TopBorder(),
            New OxSheet.BottomBorder(), New OxSheet.DiagonalBorder())) With {.Count = 1UI}
        Dim styleFormats As New OxSheet.CellStyleFormats(
            New OxSheet.CellFormat() With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI}) With {.Count = 1UI}
        ' Index 0 is the default; 1 (DateStyle) shows a date, 2 (DateTimeStyle) a date and time.
        Dim cellFormats As New OxSheet.CellFormats(
            New OxSheet.CellFormat() With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .FormatId = 0UI},
            New OxSheet.CellFormat() With {.NumberFormatId = 14UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .FormatId = 0UI, .ApplyNumberFormat = True},
            New OxSheet.CellFormat() With {.NumberFormatId = 22UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .FormatId = 0UI, .ApplyNumberFormat = True}) With {.Count = 3UI}
        Dim cellStyles As New OxSheet.CellStyles(
            New OxSheet.CellStyle() With {.Name = "Normal", .FormatId = 0UI, .BuiltinId = 0UI}) With {.Count = 1UI}
        Return New OxSheet.Stylesheet(fonts, fills, borders, styleFormats, cellFormats, cellStyles)
    End Function

End Module
