Imports System.IO.Compression
Imports System.Security

''' <summary>Writes a plain .xlsx workbook for the jobs to read: every cell a string.</summary>
Public Module Workbook

    ''' <summary>Each sheet is its name and its rows from row 1, column A first.</summary>
    Public Sub WriteWorkbook(fileName As String, ParamArray sheets As Tuple(Of String, String()())())
        ' Disposing the archive at End Using writes the central directory and closes the file
        ' stream.
        Using zip As New ZipArchive(File.Create(fileName), ZipArchiveMode.Create)
            ' The numbers 1 to N keep the part names, sheet IDs and relationship IDs in step;
            ' sheet n takes its data from sheets(n - 1).
            Dim names = Enumerable.Range(1, sheets.Length)
            ' Each worksheet part needs its own content-type override, or readers will not treat
            ' it as a worksheet.
            Add(zip, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" &
                String.Concat(names.Select(Function(n) $"<Override PartName=""/xl/worksheets/sheet{n}.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>")) & "</Types>")
            ' The package-level relationship is how readers find xl/workbook.xml.
            Add(zip, "_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            ' Sheet names are XML-escaped, and r:id rIdn must match the entry in workbook.xml.rels
            ' built next.
            Add(zip, "xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets>" &
                String.Concat(names.Select(Function(n) $"<sheet name=""{SecurityElement.Escape(sheets(n - 1).Item1)}"" sheetId=""{n}"" r:id=""rId{n}""/>")) & "</sheets></workbook>")
            Add(zip, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                String.Concat(names.Select(Function(n) $"<Relationship Id=""rId{n}"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet{n}.xml""/>")) & "</Relationships>")
            ' Rows are numbered from the Select index plus one. Cells carry no reference, so they
            ' fall into columns from A in order, and inline strings avoid a shared-strings part.
            For Each n In names
                Add(zip, $"xl/worksheets/sheet{n}.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" &
                    String.Concat(sheets(n - 1).Item2.Select(Function(row, r) $"<row r=""{r + 1}"">" &
                        String.Concat(row.Select(Function(cell) $"<c t=""inlineStr""><is><t>{SecurityElement.Escape(cell)}</t></is></c>")) & "</row>")) &
                    "</sheetData></worksheet>")
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Pairs a sheet name with its rows, each row an array of cell texts.
    ''' </summary>
    Public Function Sheet(name As String, ParamArray rows As String()()) As Tuple(Of String, String()())
        Return Tuple.Create(name, rows)
    End Function

    ''' <summary>
    ''' In Create mode only one entry may be open at a time, so each writer is closed before the
    ''' next entry is added. The XML declaration is written before every part.
    ''' </summary>
    Private Sub Add(zip As ZipArchive, name As String, xml As String)
        Using writer As New StreamWriter(zip.CreateEntry(name).Open())
            writer.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & xml)
        End Using
    End Sub
End Module
