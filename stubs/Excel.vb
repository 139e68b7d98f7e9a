' Stand-in for Microsoft Excel and its interop library (Microsoft.Office.Interop.Excel), which cannot
' run on this machine. It loads a workbook file with ExcelDataReader, keeps its cells in memory, and
' offers only the members the program calls.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlSortOrder
        xlAscending = 1
        xlDescending = 2
    End Enum

    Public Enum XlYesNoGuess
        xlGuess = 0
        xlYes = 1
        xlNo = 2
    End Enum

    Public Enum XlSortOrientation
        xlSortColumns = 1
        xlSortRows = 2
    End Enum

    Public Enum XlSortMethod
        xlPinYin = 1
        xlStroke = 2
    End Enum

    Public Enum XlSortDataOption
        xlSortNormal = 0
        xlSortTextAsNumbers = 1
    End Enum

    <ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>
        ''' In this stub Visible and DisplayAlerts only hold their values, since there is no window
        ''' to show and no prompt for them to suppress.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean
        Public Property ActiveWorkbook As Workbook
        Public Property Selection As Range
        Public ReadOnly Property Workbooks As Workbooks

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' This stub's Quit only clears the active workbook and selection, while Excel's Quit ends
        ''' the application.
        ''' </summary>
        Public Sub Quit()
            ActiveWorkbook = Nothing
            Selection = Nothing
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        ''' <summary>Reads every sheet of the .xlsx or .xls file and makes it the active workbook.</summary>
        Public Function Open(Filename As String) As Workbook
            Dim book As New Workbook
            Using stream As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Worksheet(mApp, reader.Name)
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            For column = 0 To values.Length - 1
                                values(column) = reader.GetValue(column)
                            Next
                            sheet.Rows.Add(values)
                        End While
                        book.Worksheets.Add(sheet)
                    Loop While reader.NextResult()
                End Using
            End Using
            mApp.ActiveWorkbook = book
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets

        ''' <summary>
        ''' Close does nothing here, unlike Excel, which closes the workbook and may ask to save
        ''' changes.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly mSheets As New List(Of Worksheet)

        ''' <summary>Index is a 1-based number or a sheet name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    For Each sheet In mSheets
                        If String.Compare(sheet.Name, CStr(Index), True) = 0 Then Return sheet
                    Next
                    Throw New ArgumentException("No sheet named " & CStr(Index))
                End If
                Return mSheets(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Add(sheet As Worksheet)
            mSheets.Add(sheet)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mSheets.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Public ReadOnly Property Application As Application
        Public Property Name As String
        ''' <summary>The cell values row by row: Rows(0)(0) is A1; a missing value is an empty cell.</summary>
        Friend ReadOnly Rows As New List(Of Object())

        Friend Sub New(app As Application, sheetName As String)
            Application = app
            Name = sheetName
        End Sub

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
            End Get
        End Property

        Public ReadOnly Property Columns(Address As String) As Range
            Get
                Return Range(Address)
            End Get
        End Property

        ''' <summary>Address is a cell ("A1") or whole columns ("A:K").</summary>
        Public ReadOnly Property Range(Address As String) As Range
            Get
                Dim parts = Address.Split(":"c)
                Dim first = ParseCell(parts(0))
                Dim last = ParseCell(parts(parts.Length - 1))
                If parts.Length > 1 AndAlso last.Y = 0 Then last.Y = Integer.MaxValue
                If first.Y = 0 Then first.Y = 1
                Return New Range(Me, first.Y, first.X, last.Y, last.X)
            End Get
        End Property

        ''' <summary>X is the column number and Y the row number, 0 when the address has none.</summary>
        Private Shared Function ParseCell(address As String) As Drawing.Point
            Dim cell As New Drawing.Point(0, 0)
            For Each c In address.Trim().ToUpperInvariant()
                If Char.IsLetter(c) Then
                    cell.X = cell.X * 26 + AscW(c) - AscW("A"c) + 1
                Else
                    cell.Y = cell.Y * 10 + AscW(c) - AscW("0"c)
                End If
            Next
            Return cell
        End Function

        Friend Function GetValue(row As Integer, column As Integer) As Object
            If row < 1 OrElse row > Rows.Count Then Return Nothing
            Dim values = Rows(row - 1)
            If column < 1 OrElse column > values.Length Then Return Nothing
            Return values(column - 1)
        End Function

        Friend Sub SetValue(row As Integer, column As Integer, value As Object)
            While Rows.Count < row
                Rows.Add(New Object() {})
            End While
            Dim values = Rows(row - 1)
            If values.Length < column Then
                ReDim Preserve values(column - 1)
                Rows(row - 1) = values
            End If
            values(column - 1) = value
        End Sub

        Friend ReadOnly Property ColumnCount As Integer
            Get
                Return If(Rows.Count = 0, 0, Rows.Max(Function(values) values.Length))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly mSheet As Worksheet
        Private ReadOnly mRow1, mColumn1, mRow2, mColumn2 As Integer

        Friend Sub New(sheet As Worksheet, row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer)
            mSheet = sheet
            mRow1 = row1
            mColumn1 = column1
            mRow2 = row2
            mColumn2 = column2
        End Sub

        ''' <summary>The cell at row and column counted from the range's top left cell, from 1.</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = 1) As Range
            Get
                Dim row = mRow1 + CInt(RowIndex) - 1
                Dim column = mColumn1 + CInt(ColumnIndex) - 1
                Return New Range(mSheet, row, column, row, column)
            End Get
        End Property

        ''' <summary>
        ''' This stub gives only the top left cell and cannot be set, while Excel's Value can be set
        ''' and gives an array for a range of several cells.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return mSheet.GetValue(mRow1, mColumn1)
            End Get
        End Property

        ''' <summary>The top left cell's value as displayed, "" for an empty cell.</summary>
        Public ReadOnly Property Text As String
            Get
                ' Number formats are ignored here, though Excel's Text follows them: numbers go
                ' through CStr and dates use a fixed yyyy/M/d pattern.
                Dim cell = Value
                If cell Is Nothing OrElse IsDBNull(cell) Then Return ""
                If TypeOf cell Is DateTime Then
                    Dim time = CDate(cell)
                    Return If(time.TimeOfDay = TimeSpan.Zero, time.ToString("yyyy/M/d"), time.ToString("yyyy/M/d H:mm"))
                End If
                If TypeOf cell Is Boolean Then Return If(CBool(cell), "TRUE", "FALSE")
                Return CStr(cell)
            End Get
        End Property

        ''' <summary>
        ''' Returns the same range, so indexing it picks a single cell, whereas Excel's Columns
        ''' indexes whole columns.
        ''' </summary>
        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, while Excel widens the columns to fit their contents.
        ''' </summary>
        Public Sub AutoFit()
        End Sub

        Public Sub [Select]()
            mSheet.Application.Selection = Me
        End Sub

        ''' <summary>
        ''' Reorders the range's rows by up to three key columns, keeping rows of equal keys in their
        ''' order. Numbers come before text and empty cells last. The first row stays in place unless
        ''' Header is xlNo.
        ''' </summary>
        Public Sub Sort(Optional Key1 As Object = Nothing, Optional Order1 As Object = XlSortOrder.xlAscending,
                        Optional Key2 As Object = Nothing, Optional Type As Object = Nothing,
                        Optional Order2 As Object = XlSortOrder.xlAscending, Optional Key3 As Object = Nothing,
                        Optional Order3 As Object = XlSortOrder.xlAscending, Optional Header As Object = XlYesNoGuess.xlNo,
                        Optional OrderCustom As Object = Nothing, Optional MatchCase As Object = Nothing,
                        Optional Orientation As Object = Nothing, Optional SortMethod As Object = Nothing,
                        Optional DataOption1 As Object = Nothing, Optional DataOption2 As Object = Nothing,
                        Optional DataOption3 As Object = Nothing)
            Dim keys As New List(Of Integer)
            Dim descending As New List(Of Boolean)
            For Each pair In {New Object() {Key1, Order1}, New Object() {Key2, Order2}, New Object() {Key3, Order3}}
                If pair(0) IsNot Nothing Then
                    keys.Add(CType(pair(0), Range).mColumn1 - mColumn1)
                    descending.Add(CInt(pair(1)) = XlSortOrder.xlDescending)
                End If
            Next
            ' This stub treats xlGuess as a header row, where Excel guesses. It ignores MatchCase,
            ' Orientation and the DataOptions, so text always compares without case.
            Dim firstRow = If(CInt(Header) = XlYesNoGuess.xlNo, mRow1, mRow1 + 1)
            Dim lastRow = Math.Min(mRow2, mSheet.Rows.Count)
            Dim width = Math.Min(mColumn2, mSheet.ColumnCount) - mColumn1 + 1
            If lastRow <= firstRow OrElse width < 1 Then Exit Sub

            Dim rows As New List(Of Object())
            For row = firstRow To lastRow
                Dim values(width - 1) As Object
                For column = 0 To width - 1
                    values(column) = mSheet.GetValue(row, mColumn1 + column)
                Next
                rows.Add(values)
            Next
            Dim sorted = rows.Select(Function(values, index) New With {values, index}).ToList()
            sorted.Sort(Function(a, b)
                            For k = 0 To keys.Count - 1
                                Dim result = CompareCells(a.values(keys(k)), b.values(keys(k)), descending(k))
                                If result <> 0 Then Return result
                            Next
                            Return a.index.CompareTo(b.index)
                        End Function)
            For row = 0 To sorted.Count - 1
                For column = 0 To width - 1
                    mSheet.SetValue(firstRow + row, mColumn1 + column, sorted(row).values(column))
                Next
            Next
        End Sub

        Private Shared Function CompareCells(a As Object, b As Object, descending As Boolean) As Integer
            Dim aEmpty = a Is Nothing OrElse IsDBNull(a) OrElse CStr(a) = ""
            Dim bEmpty = b Is Nothing OrElse IsDBNull(b) OrElse CStr(b) = ""
            If aEmpty OrElse bEmpty Then Return aEmpty.CompareTo(bEmpty)
            Dim aNumber = Not TypeOf a Is String
            Dim bNumber = Not TypeOf b Is String
            Dim result As Integer
            If aNumber AndAlso bNumber Then
                result = CDbl(If(TypeOf a Is DateTime, CDate(a).ToOADate(), a)).CompareTo(CDbl(If(TypeOf b Is DateTime, CDate(b).ToOADate(), b)))
            ElseIf aNumber OrElse bNumber Then
                result = If(aNumber, -1, 1)
            Else
                result = String.Compare(CStr(a), CStr(b), StringComparison.CurrentCultureIgnoreCase)
            End If
            Return If(descending, -result, result)
        End Function
    End Class

End Namespace
