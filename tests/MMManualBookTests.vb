Imports System.Text

''' <summary>The MM manual book job (frmCreateMMManualBook).</summary>
Public Class MMManualBookTests

    ''' <summary>
    ''' The form is opened through its menu item. The three folders are filled, the book is created,
    ''' and End closes the dialog.
    ''' </summary>
    Private Shared Function Create(input As String, pdf As String, out As String) As List(Of String)
        Return User.UseDialog(Of frmCreateMMManualBook)(Function(main) main.mnuToolsMMBook,
                              Sub(form)
                                  form.txtInFolder.Text = input
                                  form.txtPDFFolder.Text = pdf
                                  form.txtOutFolder.Text = out
                                  form.btnCreateMMBook.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    <Fact>
    Public Sub TheManualXMLFilesBecomeABookWithIndexHTMLAndPrintPDFs()
        Dim root = User.NewFolder()
        ' The part before the underscore, MM01, names the output folder, and the whole folder name
        ' becomes the title "MM01 Engine".
        Dim input = root & "/MM01_Engine"
        For Each folder In {input, root & "/pdf", root & "/out"}
            Directory.CreateDirectory(folder)
        Next
        File.WriteAllText(input & "/a.xml", "<manual><story><head1 id=""c1"">Chapter 1</head1><head2 id=""s1"">Section 1</head2></story></manual>")
        File.WriteAllText(input & "/b.xml", "<manual><story><head1 id=""c2"">Chapter 2</head1><head2 id=""s2"">Section 2</head2></story></manual>")
        ' c.xml uses id x for both headings.
        File.WriteAllText(input & "/c.xml", "<manual><story><head1 id=""x"">Chapter 3</head1><head2 id=""x"">Section 3</head2></story></manual>")
        ' bad.xml is not well-formed XML, so loading it must fail and be logged.
        File.WriteAllText(input & "/bad.xml", "<manual><story>")
        File.WriteAllText(input & "/pic.jpg", "jpg")
        ' A-print.pdf is the only print PDF, and it is expected to come out as a.pdf.
        File.WriteAllText(root & "/pdf/A-print.pdf", "print A")

        Assert.Equal({"整備ﾏﾆｭｱﾙﾌﾞｯｸ作成処理終了しました。"}, Create(input, root & "/pdf", root & "/out"))

        Dim book = root & "/out/MM01"
        Dim index As New Xml.XmlDocument
        index.Load(book & "/MM01@INDEX.xml")
        Assert.Equal("MM01 Engine", index.DocumentElement.GetAttribute("ja_title"))
        Assert.Equal("Chapter 1", index.SelectSingleNode("/Book/Chapter[@id='c1']/@ja_title").Value)
        ' id_p records which XML file each section came from.
        Assert.Equal("a.xml", index.SelectSingleNode("/Book/Chapter[@id='c1']/Chapter[@id='s1']/@id_p").Value)
        Assert.Equal("Section 2", index.SelectSingleNode("/Book/Chapter[@id='c2']/Chapter[@id='s2']/@ja_title").Value)
        ' Section 3 appears once even though its id repeats its chapter's id.
        Assert.Equal(1, index.SelectNodes("//Chapter[@ja_title='Section 3']").Count)
        Assert.True(File.Exists(book & "/skipindex"))
        Assert.Equal("print A", File.ReadAllText(book & "/PDF/a.pdf"))
        ' b has no print PDF, so no b.pdf is made, but its XML is still copied to HTML.
        Assert.False(File.Exists(book & "/PDF/b.pdf"))
        Assert.True(File.Exists(book & "/HTML/b.xml"))
        ' Files that are not XML, such as pic.jpg, are copied to HTML as well.
        Assert.True(File.Exists(book & "/HTML/pic.jpg"))
        ' Err.txt is written into the input folder.
        Assert.Contains("bad.xmlのﾛｰﾄﾞに失敗しました。", File.ReadAllText(input & "/Err.txt", Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub AFolderWithoutXMLIsLoggedAndAMissingOrEmptyFolderRefused()
        Dim root = User.NewFolder()
        Dim input = root & "/MM02_Empty"
        Directory.CreateDirectory(input)
        ' An existing folder with no XML files is logged and no book folder is created.
        Create(input, root, root)
        Assert.Contains("指定したﾌｫﾙﾀﾞに整備ﾏﾆｭｱﾙXMLﾌｧｲﾙは1つもありませんでした。確認してください。", File.ReadAllText(input & "/Err.txt", Encoding.GetEncoding("Shift_JIS")))
        Assert.False(Directory.Exists(root & "/MM02"))

        File.Delete(input & "/Err.txt")
        ' A missing input folder is refused before any Err.txt is written.
        Assert.Equal({"指定された整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞは存在しません。確認してください。"}, Create(root & "/none", root, root))
        Assert.False(File.Exists(input & "/Err.txt"))
        ' Deleting the settings file clears any remembered input folder, so the empty field really
        ' stays empty.
        File.Delete(AftamaINIFile)
        File.Delete("/Err.txt")
        Assert.Equal({"整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。"}, Create("", root, root))
        Assert.False(File.Exists("/Err.txt"))
    End Sub
End Class
