Imports System.Text

''' <summary>The Main HTML job (frmCreateMainHTML).</summary>
Public Class MainHTMLTests

    Private Shared Function ModelRow(category As String, series As String, model As String, book As String) As String()
        ' The 28 cells are: category ID, three category names, series ID, three series names,
        ' model, three model names, "B" plus the model, spacers and numbers, three link texts (本,
        ' Book, 书 as asserted), the book code, six blanks, and ○.
        Return {category, "ポンプ", "Pump", "泵", series, "シリーズ", "Series", "系列", model, "機種", "Model", "机种", "B" & model,
                "", "1", "2", "3", "本", "Book", "书", book, "", "", "", "", "", "", "○"}
    End Function

    Private Shared Function ManualRow(category As String, book As String) As String()
        ' The book code is in column 8, and the three titles before it become the link texts.
        Return {category, "ポンプ", "Pump", "泵", "", "手引", "Manual", "手册", book}
    End Function

    ''' <summary>Runs the job from the menu on the three workbooks; returns the messages shown.</summary>
    Private Shared Function Create(models As String, oh As String, mm As String, out As String) As List(Of String)
        Return User.UseDialog(Of frmCreateMainHTML)(Function(main) main.mnuToolsCreateMainHTML,
                              Sub(form)
                                  form.txtInFile.Text = models
                                  form.txtInFileOHM.Text = oh
                                  form.txtInFileMM.Text = mm
                                  form.txtOutFolder.Text = out
                                  form.btnCreateMainHTML.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    <Fact>
    Public Sub ModelOHAndMMListsBecomeIndexXMLAndPages()
        Dim root = User.NewFolder()
        Directory.CreateDirectory(root & "/out")
        ' Each workbook's first row is a header and yields no page.
        WriteWorkbook(root & "/models.xlsx", Sheet("Sheet1", ModelRow("head", "", "", ""), ModelRow("PUMP", "S1", "M100", "AB100"), ModelRow("PUMP", "S2", "M200", "AB200")))
        WriteWorkbook(root & "/oh.xlsx", Sheet("Sheet1", ManualRow("head", ""), ManualRow("PUMP", "OH01JA")))
        WriteWorkbook(root & "/mm.xlsx", Sheet("Sheet1", ManualRow("head", ""), ManualRow("PUMP", "MM01EN")))

        Assert.Equal({"ﾒｲﾝHTML作成処理終了しました。"}, Create(root & "/models.xlsx", root & "/oh.xlsx", root & "/mm.xlsx", root & "/out"))

        ' Pages are named by language, category and series, for example JA_PUMP_S1.
        Dim series1 = File.ReadAllText(root & "/out/JA_PUMP_S1.html")
        Assert.Contains("ポンプ", series1)
        ' The link points at the book code folder, and each series page lists only its own models.
        Assert.Contains("<a href=""AB100/"">本</a>", series1)
        Assert.DoesNotContain("AB200", series1)
        Assert.Contains("<a href=""EN_PUMP_S2.html"">Series</a>", File.ReadAllText(root & "/out/EN_PUMP_S1.html"))
        Assert.Contains("<a href=""AB200/"">书</a>", File.ReadAllText(root & "/out/ZH_PUMP_S2.html"))
        ' Manual pages add O or M after the category; the links point at the book's @INDEX.xml.
        Assert.Contains("<a href=""OH01JA/OH01JA@INDEX.xml"">手引</a>", File.ReadAllText(root & "/out/JA_PUMPO.html"))
        Assert.Contains("<a href=""MM01EN/MM01EN@INDEX.xml"">Manual</a>", File.ReadAllText(root & "/out/EN_PUMPM.html"))
        Assert.True(File.Exists(root & "/out/ZH_PUMPM.html"))
        ' The MM and OH lists are also written as XML under AppData.
        Assert.Contains("MM01EN", File.ReadAllText(User.AppData & "/JalvotecMMMainINDEX.xml"))
        Assert.Contains("OH01JA", File.ReadAllText(User.AppData & "/JalvotecOHMMainINDEX.xml"))
        Dim instance = File.ReadAllText(root & "/out/Instance@INDEX.xml")
        Assert.Contains("id_b=""AB100""", instance)
        Assert.Contains("id_b=""OH01JA""", instance)
        Assert.Contains("id_b=""MM01EN""", instance)
        Assert.Contains("エラーはありませんでした。処理を終了します。", File.ReadAllText(root & "/Err.txt", Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub BadCategoryIdsBlankColumnsAnEmptySheetAndAnUnreadableListAreLogged()
        Dim root = User.NewFolder()
        Directory.CreateDirectory(root & "/out")
        Dim blank = ModelRow("PUMP", "S1", "M100", "AB100")
        blank(2) = ""
        ' Row 2's category has a space, row 3's has $, and row 4 has an empty English category
        ' name; the log counts rows with the header as row 1.
        WriteWorkbook(root & "/models.xlsx", Sheet("Sheet1", ModelRow("head", "", "", ""), ModelRow("PU MP", "S1", "M100", "AB100"), ModelRow("PU$MP", "S1", "M100", "AB100"), blank))
        ' The OH list has only a header, which is logged.
        WriteWorkbook(root & "/oh.xlsx", Sheet("Sheet1", ManualRow("head", "")))
        File.WriteAllText(root & "/mm.xlsx", "not a workbook")

        Assert.Equal({"ﾒｲﾝHTML作成処理終了しました。"}, Create(root & "/models.xlsx", root & "/oh.xlsx", root & "/mm.xlsx", root & "/out"))
        Assert.True(File.Exists(root & "/out/Instance@INDEX.xml"))

        Dim log = File.ReadAllText(root & "/Err.txt", Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("ｶﾃｺﾞﾘｰIDにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。2行目", log)
        Assert.Contains("ｶﾃｺﾞﾘｰIDに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。3行目", log)
        Assert.Contains("ｺﾝﾃﾝﾂ英文が未設定です。4行目", log)
        Assert.Contains("分解要領書Excelﾌｧｲﾙの先頭行にﾃﾞｰﾀが存在しないか", log)
        ' No page is written for the category with a space.
        Assert.False(File.Exists(root & "/out/JA_PU MP_S1.html"))
    End Sub

    <Fact>
    Public Sub PaddedCategoryCodesGroupAndANewCategoryMayRepeatTheLastModel()
        Dim root = User.NewFolder()
        Directory.CreateDirectory(root & "/out")
        ' "PUMP " with a trailing space groups under PUMP. FAN then repeats the same series and
        ' model and still gets its own page.
        WriteWorkbook(root & "/models.xlsx", Sheet("Sheet1", ModelRow("head", "", "", ""), ModelRow("PUMP ", "S1", "M100", "AB100"),
                                                   ModelRow("PUMP ", "S1", "M100", "AB101"), ModelRow("FAN", "S1", "M100", "AB200")))
        WriteWorkbook(root & "/oh.xlsx", Sheet("Sheet1", ManualRow("head", ""), ManualRow("PUMP", "OH01JA")))
        WriteWorkbook(root & "/mm.xlsx", Sheet("Sheet1", ManualRow("head", ""), ManualRow("eng ", "MM01JA"), ManualRow("eng ", "MM02FR"), ManualRow("pmp", "MM03EN")))

        Assert.Equal({"ﾒｲﾝHTML作成処理終了しました。"}, Create(root & "/models.xlsx", root & "/oh.xlsx", root & "/mm.xlsx", root & "/out"))

        Dim main As New Xml.XmlDocument
        main.Load(User.AppData & "/JalvotecMainINDEX.xml")
        ' Both PUMP rows keep their book codes under the one model.
        Assert.Equal(2, main.SelectNodes("/BOOK/ProductCategory[@CategoryID='PUMP']/Series/MODEL/BookCode").Count)
        Assert.Contains("<a href=""AB200/"">", File.ReadAllText(root & "/out/JA_FAN_S1.html"))
        Dim mm As New Xml.XmlDocument
        mm.Load(User.AppData & "/JalvotecMMMainINDEX.xml")
        ' Every book code in the MM index carries a LANG attribute.
        Assert.Equal(0, mm.SelectNodes("//JalvotecBookCode[not(@LANG)]").Count)
        Dim instance As New Xml.XmlDocument
        instance.Load(root & "/out/Instance@INDEX.xml")
        Dim manuals = instance.SelectNodes("/BOOK/Section[@en_title='Service Manual']/Chapter").Cast(Of Xml.XmlElement)()
        Assert.Equal({"3", "2"}, manuals.Select(Function(chapter) chapter.GetAttribute("JalvotecBookCnt")))
        For Each item In manuals.SelectMany(Function(chapter) chapter.ChildNodes.Cast(Of Xml.XmlElement)())
            ' Each manual item's category id appears exactly once among the category items.
            Assert.Equal(1, instance.SelectNodes("/BOOK/Category/CategoryItem[@id_c='" & item.GetAttribute("id_c") & "']").Count)
        Next
    End Sub

    <Fact>
    Public Sub AnEmptyOrMissingInputIsRefused()
        ' Deleting the settings file removes any remembered paths, so empty fields stay empty.
        File.Delete(AftamaINIFile)
        Assert.Equal({"機種一覧Excelﾌｧｲﾙが設定されていません。"}, Create("", "", "", ""))

        Dim root = User.NewFolder()
        WriteWorkbook(root & "/models.xlsx", Sheet("Sheet1", ModelRow("head", "", "", "")))
        ' A missing OH list is refused before any Err.txt is written.
        Assert.Equal({"指定された分解要領書一覧Excelﾌｧｲﾙは存在しません。確認してください。"}, Create(root & "/models.xlsx", root & "/none.xlsx", "", ""))
        Assert.False(File.Exists(root & "/Err.txt"))
    End Sub
End Class
