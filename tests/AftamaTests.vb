Imports System.Text

''' <summary>The aftama conversion job (frmJalvotec).</summary>
Public Class AftamaTests
    ''' <summary>
    ''' Shift_JIS is the encoding the job's own files use here: the mapping file and unit book list
    ''' are written in it, and Err.txt is read back with it.
    ''' </summary>
    Private Shared ReadOnly ShiftJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>One parts-list row of 25 columns from the columns given by index.</summary>
    Private Shared Function PLRow(ParamArray cells As Object()) As String
        ' VB array bounds are inclusive, so row(24) holds the 25 columns 0 to 24; columns not
        ' named in cells stay Nothing.
        Dim row(24) As String
        ' cells alternates a column index and its value, so the loop reads them in pairs; an odd
        ' count would read past the end of cells.
        For i = 0 To cells.Length - 1 Step 2
            row(CInt(cells(i))) = CStr(cells(i + 1))
        Next
        ' Nothing joins as an empty string, so a blank column becomes "". For example, PLRow(0,
        ' "1") gives "1" followed by 24 empty quoted fields, all separated by commas.
        Return String.Join(",", row.Select(Function(c) """" & c & """"))
    End Function

    ''' <summary>Settings, a book folder BOOK1 under PL and an OH workbook for model ABCDE.</summary>
    Private Shared Function MakeInputs() As String
        ' Every input and the SRC output live under this root, so runs do not share files other
        ' than the settings file.
        Dim root = User.NewFolder()
        ' CreateDirectory also makes the missing parents, so PL/BOOK1 comes into being with its
        ' DerivedBooks subfolder.
        For Each folder In {"PL/BOOK1/DerivedBooks", "SRC", "OH", "illust"}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        ' The header line comes first. The first two rows share section 1234567--01, and the
        ' second row's column 5 value "-1" is the one expected back as item "1-1". The third row
        ' is section 1234567--02, with quantity "AR". Columns 21 to 23 of the first row supply the
        ' INDEX.TXT header.
        File.WriteAllLines(root & "/PL/BOOK1/PL.csv", {
            "header",
            PLRow(0, "1", 1, "1234567--01", 2, "ポンプ", 3, "Pump", 5, "1", 6, "P-100", 7, "D1", 9, "2 SET", 11, "X", 21, "00001", 22, "T", 23, "ABCDE1"),
            PLRow(0, "1", 1, "1234567--01", 2, "ポンプ", 3, "Pump", 5, "-1", 6, "U-200", 8, "S2", 9, "1"),
            PLRow(0, "2", 1, "1234567--02", 3, "Valve", 5, "2", 6, "P-300", 7, "D3", 9, "AR")})
        File.WriteAllLines(root & "/PL/BOOK1/Chapter.csv", {"I,Intro,序,序,1,Sec1,節1,节1", "I,Intro,序,序,2,Sec2,節2,节2"})
        ' U-200 is listed here, and that is why it yields a LinkParts line and a Reference_1.TXT
        ' entry.
        File.WriteAllLines(root & "/PL/BOOK1/RefertoUnit.csv", {"U-200"})
        ' The title row is followed by a section that belongs to derived book D1; this is expected
        ' to produce Derived_1.TXT.
        File.WriteAllLines(root & "/PL/BOOK1/DerivedBooks/D1.csv", {"DB1,t1,t2,t3,t4,t5", "1234567--02"})
        ' Only section 1234567--01 has a mapping entry, and it maps to ill1.svg. Section
        ' 1234567--02 must find its illustration in the folder instead.
        File.WriteAllText(root & "/map.csv", "1234567--01,ill1.svg" & vbCrLf, ShiftJIS)
        ' The file is empty because only its name is checked, at the end of section 1234567--02's
        ' first line.
        File.WriteAllText(root & "/illust/x1234567-02.svg", "")
        Directory.CreateDirectory(root & "/PL/BOOK2")
        ' BOOK2 has no Chapter.csv. Its column 23 value "ABC" matches the first column of
        ' units.csv.
        File.WriteAllLines(root & "/PL/BOOK2/PL.csv", {"header", PLRow(0, "1", 1, "7654321--01", 2, "ギア", 5, "1", 6, "G-1", 9, "1", 21, "00001", 22, "T", 23, "ABC")})
        File.WriteAllText(root & "/units.csv", "ABC,ユニット" & vbCrLf, ShiftJIS)
        ' The row maps part P-100 to P001. The workbook name's leading part OH01JA reappears in
        ' the LinkNews2 line.
        WriteWorkbook(root & "/OH/OH01JA_ABCDE_Pump.xlsx", Sheet("Sheet1", {"P001", "Pump", "P-100"}))
        ' This replaces any earlier settings file. KATOCHKPDF is set to N and the other two keys
        ' point at this run's mapping file and illustration folder.
        File.WriteAllText(AftamaINIFile, "[JALVOTEC]" & vbCrLf & "KATOMAPPINGFILE=" & root & "/map.csv" & vbCrLf & "KATOILLUSTFOLDER=" & root & "/illust" & vbCrLf & "KATOCHKPDF=N" & vbCrLf)
        Return root
    End Function

    ''' <summary>Runs the conversion from the menu with the given parts-list folder; returns the messages.</summary>
    Private Shared Function Convert(root As String, plFolder As String) As List(Of String)
        ' The form is opened through its menu item. The lambda fills the fields, converts, and
        ' clicks End, so the dialog closes and UseDialog can return.
        Return User.UseDialog(Of frmJalvotec)(Function(main) main.mnuToolsaftama,
                              Sub(form)
                                  form.txtPLFolder.Text = plFolder
                                  form.txtSRC.Text = root & "/SRC"
                                  form.txtOHXLSFolder.Text = root & "/OH"
                                  form.txtUnitBookList.Text = root & "/units.csv"
                                  form.btnConvKF.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    <Fact>
    Public Sub EveryBookFolderBecomesAnAftamaSourceBook()
        Dim root = MakeInputs()

        ' With both book folders converted, the completion message is the only one shown.
        Assert.Equal({"処理が終了しました"}, Convert(root, root & "/PL/*"))

        ' Each book folder gets an output folder of the same name under SRC.
        Dim book = root & "/SRC/BOOK1"
        ' There is one file per section number from column 1: a header line, then one line per
        ' parts-list row.
        Dim section1 = File.ReadAllLines(book & "/PL/1234567--01.TXT")
        ' The header holds the section, its number, three combined titles padded with spaces, the
        ' raw titles, and finally the mapped illustration ill1.svg.
        Assert.Equal("1234567--01" & vbTab & "1" & vbTab & "1234567--01 ポンプ  " & vbTab & "1234567--01 Pump  " & vbTab & "1234567--01   " & vbTab & "ポンプ" & vbTab & "Pump" & vbTab & vbTab & vbTab & vbTab & "ill1.svg", section1(0))
        ' "2 SET" comes out as "2 SETS" with the count 2 next to it, and the column 11 value X
        ' lands in the last field.
        Assert.Equal("1234567--01" & vbTab & "1" & vbTab & "P-100" & vbTab & "D1" & vbTab & vbTab & vbTab & "2 SETS" & vbTab & "2" & vbTab & vbTab & "1" & vbTab & vbTab & "X", section1(1))
        ' Column 8's S2 is repeated in three fields of this unit row.
        Assert.Equal("1234567--01" & vbTab & "1-1" & vbTab & "U-200" & vbTab & "S2" & vbTab & "S2" & vbTab & "S2" & vbTab & "1" & vbTab & "1" & vbTab & vbTab & vbTab & vbTab, section1(2))
        ' The LinkNews2 line comes from the OH workbook match on P-100; the LinkParts line comes
        ' from U-200 being listed in RefertoUnit.csv.
        Assert.Equal({"LinkNews2" & vbTab & "P-100" & vbTab & vbTab & "OH01JA" & vbTab & "P001.pdf" & vbTab & vbTab,
                      "LinkParts" & vbTab & "U-200" & vbTab & vbTab & "U-2" & vbTab & "U-200" & vbTab & vbTab},
                     File.ReadAllLines(book & "/PL/1234567--01_LinkList.TXT"))
        Dim section2 = File.ReadAllLines(book & "/PL/1234567--02.TXT")
        ' Section 2 has no mapping entry, so its illustration name comes from the file in the
        ' illust folder.
        Assert.EndsWith(vbTab & "x1234567-02.svg", section2(0))
        ' A non-numeric quantity like AR stays as text, with a count of 0.
        Assert.Contains(vbTab & "AR" & vbTab & "0" & vbTab, section2(1))
        ' A section whose parts match neither the OH workbook nor RefertoUnit.csv gets no link
        ' list file.
        Assert.False(File.Exists(book & "/PL/1234567--02_LinkList.TXT"))

        Dim index = File.ReadAllLines(book & "/TOC/INDEX.TXT")
        ' The header is built from the first row's columns 23, 22 and 21, with the model and the
        ' number joined for the three title fields.
        Assert.Equal("ABCDE1" & vbTab & "T" & vbTab & "00001" & vbTab & "ABCDE1 00001" & vbTab & "ABCDE1 00001" & vbTab & "ABCDE1 00001", index(0))
        Assert.Equal("I" & vbTab & "Intro" & vbTab & "序" & vbTab & "序", index(1))
        Assert.StartsWith(vbTab & "1" & vbTab & "Sec1" & vbTab & "節1" & vbTab & "节1" & vbTab & "1234567--01" & vbTab & "1" & vbTab, index(2))
        Assert.StartsWith(vbTab & "2" & vbTab & "Sec2" & vbTab & "節2" & vbTab & "节2" & vbTab & "1234567--02" & vbTab & "2" & vbTab, index(3))
        ' That is one header line, one chapter line and one line per section, so four in all.
        Assert.Equal(4, index.Length)
        Dim reference = File.ReadAllLines(book & "/TOC/Reference_1.TXT")
        Assert.StartsWith("ABCDE1U" & vbTab, reference(0))
        ' The unit U-200 is listed under section 1234567--01 and marked *0.
        Assert.StartsWith("1234567--01" & vbTab & "U-200" & vbTab & vbTab & vbTab & "U-2" & vbTab & "U-200" & vbTab & "*0", reference(1))
        ' The file starts with the title row of D1.csv followed by the chapter line.
        Assert.Equal({"DB1" & vbTab & "t1" & vbTab & "t2" & vbTab & "t3" & vbTab & "t4" & vbTab & "t5", "I" & vbTab & "Intro" & vbTab & "序" & vbTab & "序"},
                     File.ReadAllLines(book & "/TOC/Derived_1.TXT").Take(2))
        ' A unit book takes its name from the UNIT book list; without Chapter.csv each section is a line.
        Assert.Equal({"ABC" & vbTab & "T" & vbTab & "00001" & vbTab & "00001 ユニット" & vbTab & "00001 ユニット" & vbTab & "00001 ユニット",
                      "Nothing" & vbTab & vbTab & vbTab & "7654321--01" & vbTab & "1" & vbTab & "7654321--01 ギア  " & vbTab & "7654321--01   " & vbTab & "7654321--01   " & vbTab & "ギア" & vbTab & vbTab & vbTab & vbTab},
                     File.ReadAllLines(root & "/SRC/BOOK2/TOC/INDEX.TXT"))
        ' The log is written to the SRC folder, not to a book folder.
        Dim log = File.ReadAllText(root & "/SRC/Err.txt", ShiftJIS)
        ' "(2/2)" appears because two book folders were processed.
        Assert.Contains("(2/2)", log)
        ' BOOK2 has no Chapter.csv, and that is logged, yet its INDEX.TXT is still written.
        Assert.Contains("章節定義ﾌｧｲﾙがありませんでした。", log)
        Assert.Contains("エラーはありませんでした。処理を終了します。", log)
    End Sub

    <Fact>
    Public Sub MissingMappingFileAFolderWithoutCSVAndEmptyChapterOrDerivedFilesAreLogged()
        Dim root = MakeInputs()
        ' With the mapping file named in the settings gone, the conversion logs it.
        File.Delete(root & "/map.csv")
        Convert(root, root & "/PL/BOOK1")
        Assert.Contains("組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙがありませんでした。", File.ReadAllText(root & "/SRC/Err.txt", ShiftJIS))

        root = MakeInputs()
        ' A book folder with no CSV files is logged and processing stops.
        Directory.CreateDirectory(root & "/PL/EMPTY")
        Convert(root, root & "/PL/EMPTY")
        Assert.Contains("指定した部品関連ﾌｫﾙﾀﾞにはﾌｧｲﾙがありませんでした。処理を中止します。", File.ReadAllText(root & "/SRC/Err.txt", ShiftJIS))

        root = MakeInputs()
        ' An empty Chapter.csv stops the book before INDEX.TXT is written.
        File.WriteAllText(root & "/PL/BOOK1/Chapter.csv", "")
        Convert(root, root & "/PL/BOOK1")
        Assert.Contains("章節定義ﾌｧｲﾙにﾚｺｰﾄﾞがありませんでした。処理を中止します。", File.ReadAllText(root & "/SRC/Err.txt", ShiftJIS))
        Assert.False(File.Exists(root & "/SRC/BOOK1/TOC/INDEX.TXT"))

        root = MakeInputs()
        ' This first run writes Derived_1.TXT from D1.csv.
        Convert(root, root & "/PL/BOOK1")
        File.Delete(root & "/PL/BOOK1/DerivedBooks/D1.csv")
        ' D2.csv has only its title row, with no section lines after it.
        File.WriteAllLines(root & "/PL/BOOK1/DerivedBooks/D2.csv", {"DB2,t1,t2,t3,t4,t5"})
        Convert(root, root & "/PL/BOOK1")
        Assert.Contains("仕様違い目次ファイルにブック関連データ以外のレコードがありませんでした。", File.ReadAllText(root & "/SRC/Err.txt", ShiftJIS))
        ' The Derived_1.TXT from the first run is gone too, so derived output is not left over
        ' from a previous run.
        Assert.Empty(Directory.GetFiles(root & "/SRC/BOOK1/TOC", "Derived_*"))
    End Sub
End Class
