Imports System.Text

''' <summary>The news index HTML job (frmCreateNewsIndex).</summary>
Public Class NewsIndexTests

    Private Shared Function Create(newsList As String, out As String) As List(Of String)
        Return User.UseDialog(Of frmCreateNewsIndex)(Function(main) main.mnuToolsCreateNewsIndex,
                              Sub(form)
                                  form.txtInFile.Text = newsList
                                  form.txtOutFolder.Text = out
                                  form.btnCreateNewsIndexHTML.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    Private Shared Function News(code As String, category As String, id As String, day As String) As String()
        ' The names are built from the trimmed category, while the raw, possibly padded category
        ' stays in column 1.
        Dim name = category.Trim()
        ' The file name is "f" plus the id, and the last column is the date.
        Return {code, category, name & "の記事", name & " news", name & "新闻", id, "f" & id, "題" & id, "title " & id, "标题" & id, day}
    End Function

    <Fact>
    Public Sub TheSortedNewsListBecomesIndexXMLAndOnePagePerCategory()
        Dim root = User.NewFolder()
        Directory.CreateDirectory(root & "/out")
        ' After the header, rows are out of order by code and by date. PART is padded with a
        ' trailing space.
        WriteWorkbook(root & "/news.xlsx", Sheet("Sheet1", News("CODE", "CAT", "ID", "DATE"),
                      News("2", "PART ", "N3", "2026/03/01"), News("1", "TOOL", "N1", "2026/01/01"),
                      News("1", "TOOL", "N2", "2026/02/01"), News("2", "PART ", "N4", "2026/04/01")))

        Assert.Equal({"ﾆｭｰｽ目次HTML作成処理終了しました。"}, Create(root & "/news.xlsx", root & "/out"))

        Dim index = File.ReadAllText(User.AppData & "/NEWSINDEX.xml")
        ' Categories are ordered by code, so TOOL (code 1) comes before PART (code 2).
        Assert.True(index.IndexOf("id_c=""TOOL""") < index.IndexOf("id_c=""PART"""))
        ' Within a category the newer item N2 gets CNT 0, ahead of N1.
        Assert.Matches("CNT=""0"" NEWSID=""N2"".*\s*.*CNT=""1"" NEWSID=""N1""", index)
        Dim tool = File.ReadAllText(root & "/out/JA_NEWS_TOOL.html")
        Assert.Contains("<h2>TOOLの記事</h2>", tool)
        ' Links go to "f" plus the id plus ".xml", newest first.
        Assert.True(tool.IndexOf("<a href=""fN2.xml"">題N2</a>") < tool.IndexOf("<a href=""fN1.xml"">題N1</a>"))
        ' The trimmed category is used in page names and links.
        Assert.Contains("<a href=""EN_NEWS_PART.html"">PART news</a>", File.ReadAllText(root & "/out/EN_NEWS_PART.html"))
        Assert.Contains("title N4", File.ReadAllText(root & "/out/EN_NEWS_PART.html"))
        Assert.Contains("标题N3", File.ReadAllText(root & "/out/ZH_NEWS_PART.html"))
        Assert.Contains("エラーはありませんでした。処理を終了します。", File.ReadAllText(root & "/Err.txt", Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub AListWithoutNewsIsReportedAndAMissingOrEmptyListRefused()
        Dim root = User.NewFolder()
        Directory.CreateDirectory(root & "/out")
        WriteWorkbook(root & "/news.xlsx", Sheet("Sheet1", News("CODE", "CAT", "ID", "DATE")))
        ' A list with only a header reports a problem and still writes Err.txt.
        Assert.StartsWith("ﾆｭｰｽ目次HTML作成処理で問題が発生しました。", Create(root & "/news.xlsx", root & "/out")(0))
        Assert.True(File.Exists(root & "/Err.txt"))

        File.Delete(root & "/Err.txt")
        ' A missing list is refused before any log is written.
        Assert.Equal({"指定されたﾆｭｰｽ一覧Excelﾌｧｲﾙは存在しません。確認してください。"}, Create(root & "/none.xlsx", root & "/out"))
        Assert.False(File.Exists(root & "/Err.txt"))
        ' Deleting the settings file clears the remembered list path, so the empty field stays
        ' unset.
        File.Delete(AftamaINIFile)
        Assert.Equal({"ﾆｭｰｽ一覧Excelﾌｧｲﾙが設定されていません。"}, Create("", ""))
    End Sub
End Class
