Imports System.Text

''' <summary>The OH manual book job (frmOHManualBook).</summary>
Public Class OHManualBookTests

    ''' <summary>
    ''' Starts the whole program through User.UseDialog, opens the dialog from mnuToolsOHBook, sets
    ''' the list and output folders, and returns the text of every message box shown during the run.
    ''' </summary>
    Private Shared Function Create(lists As String, out As String) As List(Of String)
        Return User.UseDialog(Of frmOHManualBook)(Function(main) main.mnuToolsOHBook,
                              Sub(form)
                                  form.txtOHXLSFolder.Text = lists
                                  form.txtOutFolder.Text = out
                                  ' Create is pressed before End so the job finishes first; End
                                  ' closes the dialog so the program can exit through File.
                                  form.btnCreateOHMBook.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    <Fact>
    Public Sub EachListWorkbookBecomesABookWithItsPDFsAndIndex()
        Dim root = User.NewFolder()
        For Each folder In {"lists", "out", "pdf1", "pdf2"}
            Directory.CreateDirectory(root & "/" & folder)
        Next
        File.WriteAllText(root & "/pdf1/P002_first.pdf", "P002 from pdf1")
        File.WriteAllText(root & "/pdf2/P001_a.pdf", "P001")
        File.WriteAllText(root & "/pdf2/P002_second.pdf", "P002 from pdf2")
        ' KATOPDFFOLDER holds several PDF folders separated by a semicolon, here pdf1 then pdf2.
        File.WriteAllText(AftamaINIFile, "[JALVOTEC]" & vbCrLf & "KATOPDFFOLDER=" & root & "/pdf1;" & root & "/pdf2" & vbCrLf)
        Dim heading = {"No", "Title", "Sub"}
        ' The name splits on underscores: OH01EN_MOD_Pump gives book OH01EN, model MOD and title
        ' Pump. The rows after the heading name the PDFs by code.
        WriteWorkbook(root & "/lists/OH01EN_MOD_Pump.xlsx", Sheet("Sheet1", heading, {"P001", "Title1", "Sub1"}, {"P002", "Title2", "Sub2"}))
        ' P999 has no PDF in either folder.
        WriteWorkbook(root & "/lists/OH03JA_MOD_Missing.xlsx", Sheet("Sheet1", heading, {"P001", "T", "S"}, {"P999", "T", "S"}))
        WriteWorkbook(root & "/lists/OH$4JA_MOD_Bad.xlsx", Sheet("Sheet1", heading, {"P001", "T", "S"}))
        ' This name has only two underscore parts, so it yields no book information.
        WriteWorkbook(root & "/lists/NOTITLE_MOD.xlsx", Sheet("Sheet1", heading, {"P001", "T", "S"}))

        ' One message comes back even with three faulty workbooks, because their faults go to
        ' Err.txt in the lists folder.
        Assert.Equal({"分解要領書ﾌﾞｯｸ作成処理終了しました。"}, Create(root & "/lists", root & "/out"))

        Dim book = root & "/out/OH01EN"
        ' Each PDF is copied under its code alone, so P002_first.pdf becomes P002.pdf in the HTML
        ' folder.
        Assert.Equal("P001", File.ReadAllText(book & "/HTML/P001.pdf"))
        Assert.Equal("P002 from pdf1", File.ReadAllText(book & "/HTML/P002.pdf"))
        Assert.True(File.Exists(book & "/skipindex"))
        Dim index = File.ReadAllText(book & "/OH01EN@INDEX.xml")
        Assert.Contains("OH01 Pump", index)
        ' Each title is Sub then Title joined by a space, the same in ja and en, while zh is left
        ' empty.
        Assert.Contains("id_p=""P001.pdf"" ja_title=""Sub1 Title1"" en_title=""Sub1 Title1"" zh_title=""""", index)
        Assert.Contains("id_p=""P002.pdf""", index)
        ' P001 exists for OH03JA, yet no folder is made, so one missing PDF drops the whole book.
        Assert.False(Directory.Exists(root & "/out/OH03JA"))
        Assert.False(Directory.Exists(root & "/out/OH$4JA"))
        Dim log = File.ReadAllText(root & "/lists/Err.txt", Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("PDFﾌｧｲﾙが存在しないようです。確認してください。ﾌﾞｯｸｺｰﾄﾞ：OH03JA  PDFﾌｧｲﾙ名：P999_***.pdf", log)
        Assert.Contains("BOOKｺｰﾄﾞに半角英数字、「-」「_」以外が使用されています。確認してください。", log)
        Assert.Contains("BOOKｺｰﾄﾞ関連ﾃﾞｰﾀに問題があります。分解要領書Excelﾌｧｲﾙ名を確認してください。", log)
    End Sub

    <Fact>
    Public Sub NoPDFFolderInTheSettingsIsRefused()
        Dim root = User.NewFolder()
        File.WriteAllText(AftamaINIFile, "[JALVOTEC]" & vbCrLf & "KATOPDFFOLDER=" & vbCrLf)
        File.WriteAllText(root & "/Err.txt", "last run")
        Assert.Equal({"分解要領書用PDFﾌｧｲﾙが存在するﾌｫﾙﾀﾞが指定されていません。確認してください。"}, Create(root, root))
        ' With no PDF folder set, the job stops before it touches the old Err.txt.
        Assert.Equal("last run", File.ReadAllText(root & "/Err.txt"))
    End Sub
End Class
