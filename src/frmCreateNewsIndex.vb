' Builds per-category news index HTML pages from a spreadsheet and logs the run. The create button
' checks the two paths and saves them to the ini file. CreateNewsIndexHTML then opens the first
' worksheet through Excel automation and fills mInstanceIndex in a fixed order:
' CreateInstanceIndex, then AddCategoryNode, then AddChapterNodes. The finished XML is saved under
' the common application-data folder. For each category in m_Categories, three language XSL files
' are then applied to produce the HTML pages. Errors from every step are collected in the shared
' Errs structure, framed by FErrs and EErrs, and written to Err.txt beside the spreadsheet.
Imports System.Xml
Imports Microsoft.Office.Interop

Public Class frmCreateNewsIndex
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paths taken from the text boxes once they have been checked; m_InFile also decides which
    ''' folder receives Err.txt.
    ''' </summary>
    Private m_InFile As String
    Private m_OutFolder As String
    ''' <summary>
    ''' Distinct column-B category values in the order first met. AddCategoryNode fills it, and both
    ''' AddChapterNodes and the HTML output loop read it.
    ''' </summary>
    Private m_Categories As basJalvotec.Items

    ''' <summary>
    ''' XML index rebuilt on every run by CreateInstanceIndex and extended by the two node builders;
    ''' it is saved only when every step returned 0.
    ''' </summary>
    Private mInstanceIndex As XmlDocument

    ''' <summary>
    ''' Header and footer lines for the log; ArrangeMessage places them around the collected Errs
    ''' messages.
    ''' </summary>
    Private FErrs(3) As String
    Private EErrs(3) As String

    ''' <summary>
    ''' Called only after m_InFile and m_OutFolder are set, so the header records the paths actually
    ''' used and the start time.
    ''' </summary>
    Private Sub SetFErrs()
        FErrs(0) = "-------< ﾆｭｰｽ目次HTML作成処理開始 >-------" & Today & Space(1) & TimeOfDay
        FErrs(1) = "機種一覧Excelファイル：" & m_InFile
        FErrs(2) = "出力先フォルダ：" & m_OutFolder
        FErrs(3) = "-------------------------------------------------------------"
    End Sub
    ''' <summary>
    ''' Filled in the Finally block, so the end time is taken after the work and any error handling
    ''' have finished.
    ''' </summary>
    Private Sub SetEErrs()
        EErrs(0) = "-------------------------------------------------------------"
        EErrs(1) = "-------< ﾆｭｰｽ目次HTML作成処理終了 >-------" & Today & Space(1) & TimeOfDay
        EErrs(2) = " "
        EErrs(3) = " "
    End Sub
    'ﾌｫｰﾑがﾛｰﾄﾞされるとき
    Private Sub frmCreateNewsIndex_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load

        'iniﾌｧｲﾙの読み込み
        clsAftamaini.LoadINIFile()

        'ﾌｧｲﾙ名を設定
        m_InFile = clsAftamaini.NEWSINDEXHTMLINFILE
        m_OutFolder = clsAftamaini.NEWSINDEXHTMLOUTFOLDER

        ' Shows the paths last saved to the ini file; the create button writes them back before
        ' each run.
        txtInFile.Text = m_InFile
        txtOutFolder.Text = m_OutFolder

        ToolStripStatusLabel1.Text = ""


        '画面を更新
        Me.Refresh()
    End Sub

    '閉じるボタン
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click

        Me.Close()
    End Sub

    '機種一覧Excelﾌｧｲﾙの参照ボタン
    Private Sub btnGetInFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInFile.Click
        Dim fi As System.IO.FileInfo

        Try

            ' A FileInfo is built only for non-blank text, so the dialog can start in that file's
            ' folder; an invalid path raises and is reported by the Catch below.
            If Me.txtInFile.Text.Trim.Length > 0 Then
                fi = New System.IO.FileInfo(Me.txtInFile.Text)
            Else
                fi = Nothing
            End If

            With OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True
                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If fi IsNot Nothing Then
                    .InitialDirectory = fi.DirectoryName
                End If
                ' The name is cleared so only the folder of the current path is reused, not the
                ' file itself.
                .FileName = ""
                .Title = "機種一覧Excelﾌｧｲﾙを開く"
                .Filter = "Excelﾌｧｲﾙ(*.XLS)|*.xls|すべてのﾌｧｲﾙ (*.*)|*.*"
                .FilterIndex = 1

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtInFile.Text = .FileName
                End If

            End With


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ｴﾗｰ")
        End Try
    End Sub

    '出力先ﾌｫﾙﾀﾞの参照ボタン
    Private Sub btnGetOutFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetOutFolder.Click
        Dim di As System.IO.DirectoryInfo

        Try

            ' Same pattern as the file picker: a non-blank path preselects that folder, and a bad
            ' path is caught and shown.
            If Me.txtOutFolder.Text.Trim.Length > 0 Then
                di = New System.IO.DirectoryInfo(Me.txtOutFolder.Text)
            Else
                di = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "出力先ﾌｫﾙﾀﾞの設定"

                If di IsNot Nothing Then
                    .SelectedPath = di.FullName

                End If
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtOutFolder.Text = .SelectedPath
                End If

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ｴﾗｰ")
        End Try
    End Sub

    ''' <summary>
    ''' Checks both paths, records them, disables the form, builds and saves the XML index, then
    ''' writes three language HTML files per category. Whatever happens inside the Try, the Finally
    ''' block restores the form and writes Err.txt.
    ''' </summary>
    Private Sub btnCreateNewsIndexHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateNewsIndexHTML.Click

        Dim retval As Integer
        Dim xlsMsgs() As String
        Dim xlsFolder As String
        Dim i As Integer

        Dim wLocalAppFolder As String
        Dim wErrMsg As String

        ' These checks run before the Try, so leaving here skips the Finally block: no log file is
        ' written and the controls stay enabled.
        If (Len(Trim(txtInFile.Text)) = 0) Then
            MessageBox.Show( _
                "ﾆｭｰｽ一覧Excelﾌｧｲﾙが設定されていません。", _
                "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtInFile.Focus()
            Exit Sub
        Else
            If System.IO.File.Exists( _
                (txtInFile.Text)) Then

                m_InFile = txtInFile.Text

            Else
                MessageBox.Show( _
                "指定されたﾆｭｰｽ一覧Excelﾌｧｲﾙは存在しません。確認してください。", _
                "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtInFile.Focus()
                Exit Sub
            End If
        End If

        If (Len(Trim(txtOutFolder.Text)) = 0) Then
            MessageBox.Show( _
                "出力先ﾌｫﾙﾀﾞが設定されていません。", _
                "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtOutFolder.Focus()
            Exit Sub
        Else

            If System.IO.Directory.Exists( _
                (txtOutFolder.Text)) Then

                m_OutFolder = txtOutFolder.Text
            Else
                MessageBox.Show( _
                "指定された出力先ﾌｫﾙﾀﾞは存在しません。確認してください。", _
                "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtOutFolder.Focus()
                Exit Sub

            End If

        End If


        Try
            '最後に入力された設定値をiniファイルに記録する
            clsAftamaini.NEWSINDEXHTMLINFILE = txtInFile.Text
            clsAftamaini.NEWSINDEXHTMLOUTFOLDER = txtOutFolder.Text

            clsAftamaini.UpdateINIFile()

            ' Working folder both for the saved NEWSINDEX.xml and for the *_KATONEWSIndex.xsl
            ' files passed to LoadMSXSL2.
            wLocalAppFolder = Application.CommonAppDataPath


            m_InFile = txtInFile.Text
            m_OutFolder = txtOutFolder.Text


            ' Controls stay disabled for the whole run and are re-enabled only in the Finally
            ' block.
            txtInFile.Enabled = False
            txtOutFolder.Enabled = False
            btnCreateNewsIndexHTML.Enabled = False
            btnEnd.Enabled = False
            btnGetInFile.Enabled = False
            btnGetOutFolder.Enabled = False

            Cursor = Cursors.WaitCursor

            'Errs初期化
            Errs.Length = 0
            ' Resets the shared error list to empty with a one-element message array, so messages
            ' from an earlier run are not logged again.
            ReDim Errs.msg_Dat(Errs.Length)

            'ｴﾗｰﾒｯｾｰｼﾞ編集（最初）
            SetFErrs()


            ToolStripStatusLabel1.Text = "(1/2)NEWSINDEX.xmlﾌｧｲﾙの作成中..."

            Me.Refresh()

            ' A nonzero result means one build step has already logged its error in Errs. In that
            ' case nothing is saved and no HTML is produced, but the log is still written.
            retval = CreateNewsIndexHTML()

            If retval = 0 Then

                'NEWSINDEX.xmlの作成
                mInstanceIndex.Save(wLocalAppFolder & _
                                    "\NEWSINDEX.xml")

                ToolStripStatusLabel1.Text = "(2/2)ﾆｭｰｽ目次HTML作成中..."
                Me.Refresh()


                'NEWSINDEX.xmlと各言語のxslを使って、
                'ｶﾃｺﾞﾘ毎のﾆｭｰｽ目次HTMLを作成

                Dim cnt As Integer = 100 \ m_Categories.Length
                ' cnt is 100 integer-divided by the category count. With 3 categories cnt is 33
                ' and cnt_t is 32, and the same cnt_t and Length*2 are passed to every LoadMSXSL2
                ' call.
                Dim cnt_t As Long = cnt - 1

                ' Output names replace spaces in the category with underscores; for example, "Door
                ' Parts" gives JA_NEWS_Door_Parts.html, EN_NEWS_Door_Parts.html and
                ' ZH_NEWS_Door_Parts.html in the output folder.
                For i = 0 To m_Categories.Length - 1


                    ' Any existing file for this category and language is deleted before the
                    ' transform writes a new one.
                    If System.IO.File.Exists(m_OutFolder & _
                            "\JA_NEWS_" & _
                             Replace(m_Categories.Item(i), " ", "_") & _
                             ".html") Then

                        System.IO.File.Delete(m_OutFolder & _
                                "\JA_NEWS_" & _
                                Replace(m_Categories.Item(i), " ", "_") & _
                                ".html")

                    End If

                    If System.IO.File.Exists(m_OutFolder & _
                            "\EN_NEWS_" & _
                             Replace(m_Categories.Item(i), " ", "_") & _
                             ".html") Then

                        System.IO.File.Delete(m_OutFolder & _
                                "\EN_NEWS_" & _
                                Replace(m_Categories.Item(i), " ", "_") & _
                                ".html")

                    End If

                    If System.IO.File.Exists(m_OutFolder & _
                            "\ZH_NEWS_" & _
                             Replace(m_Categories.Item(i), " ", "_") & _
                             ".html") Then

                        System.IO.File.Delete(m_OutFolder & _
                                "\ZH_NEWS_" & _
                                Replace(m_Categories.Item(i), " ", "_") & _
                                ".html")

                    End If


                    'JA_NEWS
                    LoadMSXSL2(wLocalAppFolder & _
                                    "\NEWSINDEX.xml", _
                                wLocalAppFolder & _
                                    "\JA_KATONEWSIndex.xsl", _
                                m_OutFolder & _
                                    "\JA_NEWS_" & _
                                    Replace(m_Categories.Item(i), " ", "_") & ".html", _
                                m_Categories.Item(i), _
                                m_Categories.Length * 2, _
                                cnt_t)

                    'EN_NEWS
                    LoadMSXSL2(wLocalAppFolder & _
                                     "\NEWSINDEX.xml", _
                                 wLocalAppFolder & _
                                     "\EN_KATONEWSIndex.xsl", _
                                 m_OutFolder & _
                                     "\EN_NEWS_" & _
                                     Replace(m_Categories.Item(i), " ", "_") & ".html", _
                                 m_Categories.Item(i), _
                                 m_Categories.Length * 2, _
                                 cnt_t)


                    'ZH_NEWS
                    LoadMSXSL2(wLocalAppFolder & _
                                     "\NEWSINDEX.xml", _
                                 wLocalAppFolder & _
                                     "\ZH_KATONEWSIndex.xsl", _
                                 m_OutFolder & _
                                     "\ZH_NEWS_" & _
                                     Replace(m_Categories.Item(i), " ", "_") & ".html", _
                                 m_Categories.Item(i), _
                                 m_Categories.Length * 2, _
                                 cnt_t)

                Next

                ' The success line is added only when no step recorded a message, so the log
                ' always has at least one entry between header and footer.
                If Errs.Length = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Information, "エラーはありませんでした。処理を終了します。")
                End If


            End If

        Catch ex As Exception


            ' Exceptions not handled inside the build steps, such as a failed save or transform,
            ' are shown here. They are not added to Errs.
            MessageBox.Show( _
                    "ﾆｭｰｽ目次HTML作成処理で問題が発生しました。" & ex.Message, _
                    "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Finally

            ' Runs after both success and caught failure.
            Cursor = Cursors.Default
            ToolStripStatusLabel1.Text = ""
            Me.Refresh()
            ReDim xlsMsgs(0)

            SetEErrs()

            ' Merges FErrs, the collected Errs messages and EErrs into xlsMsgs, which is the text
            ' written to the log.
            retval = ArrangeMessage(Errs, FErrs, EErrs, xlsMsgs)

            xlsFolder = System.IO.Path.GetDirectoryName(m_InFile)

            ' Err.txt sits in the spreadsheet's folder and is deleted first, so each run leaves
            ' only its own log.
            If System.IO.File.Exists( _
                xlsFolder & "\Err.txt") Then

                System.IO.File.Delete( _
                    xlsFolder & "\Err.txt")

            End If

            retval = AddTextFile1(xlsFolder & "\Err.txt", xlsMsgs, wErrMsg)

            txtInFile.Enabled = True
            txtOutFolder.Enabled = True
            btnCreateNewsIndexHTML.Enabled = True
            btnEnd.Enabled = True
            btnGetInFile.Enabled = True
            btnGetOutFolder.Enabled = True

            ' This message appears after both successful and failed runs; details are in Err.txt
            ' or in the earlier error box.
            MessageBox.Show( _
                    "ﾆｭｰｽ目次HTML作成処理終了しました。", _
                    "処理終了", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    ''' <summary>
    ''' Deletes a folder through a late-bound Scripting.FileSystemObject. Errors are suppressed, and
    ''' the function returns Err.Number, which is 0 on success. When force is True, read-only
    ''' contents are deleted as well.
    ''' </summary>
    Public Function DeleteFolder(Folder As String, force As Boolean) As Integer
        On Error Resume Next
        Dim FileSystemObj
        FileSystemObj = CreateObject("Scripting.FileSystemObject")
        If force Then
            FileSystemObj.DeleteFolder(Folder, True)
        Else
            FileSystemObj.DeleteFolder(Folder, False)
        End If
        DeleteFolder = Err.Number
        Err.Clear()
        FileSystemObj = Nothing
    End Function

    ''' <summary>
    ''' Creates one folder through a late-bound FileSystemObject. It returns 0 on success or the
    ''' error number that the handler at L0 captured.
    ''' </summary>
    Public Function CreateFolder(Folder As String) As Integer
        On Error GoTo L0
        CreateFolder = 0
        Dim FileSystemObj
        FileSystemObj = CreateObject("Scripting.FileSystemObject")
        FileSystemObj.CreateFolder(Folder)
        FileSystemObj = Nothing
        Exit Function
L0:
        If Err.Number <> 0 Then
            CreateFolder = Err.Number
            Err.Clear()

        End If
    End Function


    ''' <summary>
    ''' Opens the input workbook in Excel and builds the index through three steps in fixed order.
    ''' It returns 0 on success and -1 if any step failed. The Finally block closes the workbook and
    ''' quits Excel in every case.
    ''' </summary>
    Private Function CreateNewsIndexHTML() As Integer


        Dim xlApp As Object
        Dim xlBook As Excel.Workbook

        Try
            ' Excel is created late-bound, so its members are resolved at run time; only the
            ' workbook and sheet use the interop types.
            xlApp = CreateObject("Excel.Application")

            Dim xlSheet As Excel.Worksheet
            Dim retval As Integer

            xlApp.Workbooks.Open(m_InFile)
            xlBook = xlApp.ActiveWorkbook

            ' Only the first worksheet is read; rows start at 2 and columns A to K are used by the
            ' builders.
            xlSheet = CType(xlBook.Worksheets(1), _
                    Excel.Worksheet)

            '各ｶﾃｺﾞﾘ毎のﾆｭｰｽ目次ﾌｧｲﾙを作成するための作業ﾌｧｲﾙNEWSINDEX.xml
            'を作成する

            retval = CreateInstanceIndex()

            ' Exit Function inside the Try still runs the Finally block, so Excel is shut down
            ' even on these early exits.
            If retval <> 0 Then
                CreateNewsIndexHTML = -1
                Exit Function
            End If

            'カテゴリーをまとめて追加

            m_Categories.Length = 0
            ' Length is cleared first, and AddCategoryNode's ReDim Preserve then rebuilds Item
            ' from index 0, so a second run does not keep old categories.
            retval = AddCategoryNode(xlSheet, m_Categories)
            If retval <> 0 Then
                CreateNewsIndexHTML = -1
                Exit Function
            End If


            '各カテゴリーに属するノードを追加

            retval = AddChapterNodes(xlSheet, _
                    m_Categories)

            If retval <> 0 Then
                CreateNewsIndexHTML = -1
                Exit Function
            End If

            CreateNewsIndexHTML = 0

        Catch ex As Exception

            AddMessage(Errs, "0", MsgBoxStyle.Critical _
                                Or MsgBoxStyle.OkOnly, _
                                "ﾆｭｰｽ目次HTMLﾌｧｲﾙの作成で問題が発生しました。 " & _
                                ex.Message)
            CreateNewsIndexHTML = -1


        Finally

            ' Alerts are turned off so closing the workbook after the in-memory sorts does not
            ' stop on a save prompt.
            If xlApp IsNot Nothing Then
                xlApp.DisplayAlerts = False
            End If
            If xlBook IsNot Nothing Then
                xlBook.Close()
            End If
            'Excelを終了する
            If xlApp IsNot Nothing Then
                xlApp.Application.Quit()
            End If
            xlBook = Nothing
            xlApp = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Replaces mInstanceIndex with a new document whose root is BOOK, carrying title, en_title and
    ''' zh_title attributes. An xml processing instruction naming utf-8 is inserted before the root
    ''' so it comes first in the saved file. Returns 0, or -1 after logging.
    ''' </summary>
    Private Function CreateInstanceIndex() As Integer

        Dim wProcInst As XmlProcessingInstruction

        Dim wXMLNode As XmlNode

        Dim wXMLAttribute As XmlAttribute

        Try

            mInstanceIndex = New XmlDocument

            'BOOKﾉｰﾄﾞを生成
            wXMLNode = mInstanceIndex.CreateElement("BOOK")

            'BOOKのﾀｲﾄﾙを追加
            wXMLAttribute = mInstanceIndex.CreateAttribute("title")
            wXMLAttribute.Value = "サンプル工業Webパーツリスト"
            wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

            wXMLAttribute = mInstanceIndex.CreateAttribute("en_title")
            wXMLAttribute.Value = "JALVOTEC Web Parts List"
            wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

            wXMLAttribute = mInstanceIndex.CreateAttribute("zh_title")
            wXMLAttribute.Value = "JALVOTEC Web Parts List"
            wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

            'BOOKﾉｰﾄﾞをXML文書に追加する

            mInstanceIndex.AppendChild(wXMLNode)

            'ProcessingInstructionを生成
            wProcInst = mInstanceIndex.CreateProcessingInstruction( _
                "xml", _
            "version =""1.0""" & Space(1) & "encoding=""" & _
                "utf-8" & """")

            ' The ProcessingInstruction is inserted
            mInstanceIndex.InsertBefore(wProcInst, _
                mInstanceIndex.ChildNodes.Item(0))

            CreateInstanceIndex = 0

        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical _
                        Or MsgBoxStyle.OkOnly, _
                        "CreateInstanceIndex:" & _
                        ex.Message & _
                        "処理を終了します。")
            CreateInstanceIndex = -1
        End Try
    End Function

    ''' <summary>
    ''' Sorts columns A:K by column A, then walks rows from 2 down. It creates one CategoryItem
    ''' under a single Category element each time column B changes, appends Category to BOOK, and
    ''' returns the category values through wCategories.
    ''' </summary>
    Private Function AddCategoryNode(ByVal xlsSheet As Excel.Worksheet, _
                    ByRef wCategories As basJalvotec.Items) As Integer
        Dim wXMLNode As XmlNode
        Dim wXMLParentNode As XmlNode
        Dim wXMLAttribute As XmlAttribute


        Dim wRow As Integer

        Dim w1Category As String

        Try

            'Categoryノードを生成
            wXMLParentNode = mInstanceIndex.CreateElement("Category")

            With xlsSheet

                .Columns("A:A").Select()
                ' This sort only reorders the open workbook; the file is closed without being
                ' saved later.
                .Range("A:K").Sort(.Range("A1"), _
                                Excel.XlSortOrder.xlAscending, , , _
                                Excel.XlSortOrder.xlAscending, , _
                                Excel.XlSortOrder.xlAscending, _
                                Excel.XlYesNoGuess.xlGuess, 1, _
                                False, _
                                Excel.XlSortOrientation.xlSortColumns, _
                                Excel.XlSortMethod.xlPinYin, _
                                Excel.XlSortDataOption.xlSortNormal, _
                                Excel.XlSortDataOption.xlSortNormal, _
                                Excel.XlSortDataOption.xlSortNormal)

                ' Row 1 is treated as a header; data starts at row 2.
                wRow = 2

                w1Category = ""

                ' The scan ends at the first row whose column B is blank after trimming, so rows
                ' below a gap are ignored.
                While Len(Trim(.Cells(wRow, 2).Text)) <> 0

                    ' A value is added only when it differs from the previous row's, so repeats
                    ' merge only when they are adjacent after the sort. Column-B values X, X, Y, X
                    ' give the categories X, Y, X.
                    If Trim(.Cells(wRow, 2).Text) <> w1Category Then

                        w1Category = Trim(.Cells(wRow, 2).Text)

                        'カテゴリｰを追加
                        ReDim Preserve wCategories.Item(wCategories.Length)
                        ' Grows Item by one element and writes at the old Length. With Length 2,
                        ' Item is resized to indices 0..2, slot 2 is set, and Length becomes 3.
                        wCategories.Item(wCategories.Length) = w1Category
                        wCategories.Length += 1


                        'CategoryItemﾉｰﾄﾞを生成
                        wXMLNode = mInstanceIndex.CreateElement("CategoryItem")

                        wXMLAttribute = mInstanceIndex.CreateAttribute("id_c")
                        wXMLAttribute.Value = w1Category
                        wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                        wXMLAttribute = mInstanceIndex.CreateAttribute("JP_CATEGORY")
                        ' Columns C, D and E supply the Japanese, English and Chinese names, taken
                        ' from the first row of each new category.
                        wXMLAttribute.Value = .Cells(wRow, 3).Text
                        wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                        wXMLAttribute = mInstanceIndex.CreateAttribute("EN_CATEGORY")
                        wXMLAttribute.Value = .Cells(wRow, 4).Text
                        wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                        wXMLAttribute = mInstanceIndex.CreateAttribute("ZH_CATEGORY")
                        wXMLAttribute.Value = .Cells(wRow, 5).Text
                        wXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                        ' カテゴリｰをCategoryに追加する
                        wXMLParentNode.AppendChild(wXMLNode)

                    End If

                    wRow += 1

                End While

                ' Category is attached to BOOK only after the loop, so a failure partway through
                ' adds nothing to the document.
                mInstanceIndex.DocumentElement.AppendChild(wXMLParentNode)


            End With

            AddCategoryNode = 0

        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical _
                        Or MsgBoxStyle.OkOnly, _
                        "AddCategoryNode:" & ex.Message & _
                        "処理を終了します。")
            AddCategoryNode = -1
        End Try

    End Function

    ''' <summary>
    ''' Re-sorts the whole sheet, then, for each category, scans every row and adds a Chapter per
    ''' matching row under a ProductCategory element. All ProductCategory elements go under one
    ''' Section appended to BOOK. Cost grows with categories times rows.
    ''' </summary>
    Private Function AddChapterNodes(ByVal xlsSheet As Excel.Worksheet, _
                            ByVal wCategories As basJalvotec.Items) As Integer
        Dim wChapterNode As XmlNode
        Dim wXMLNode As XmlNode
        Dim wXMLParentNode As XmlNode
        Dim wXMLAttribute As XmlAttribute

        Dim wChpXMLNode As XmlNode

        Dim wRow As Integer
        Dim wCnt As Integer

        Dim wX As Integer

        Try

            With xlsSheet

                .Cells.Select()

                ' Sort order is column A ascending, then K descending, then F descending, so
                ' Chapter elements follow that order within each category.
                .Application.Selection.Sort(Key1:=.Range("A2"), Order1:=Excel.XlSortOrder.xlAscending, Key2:=.Range("K2"), Order2:=Excel.XlSortOrder.xlDescending, Key3:=.Range("F2"), Order3:=Excel.XlSortOrder.xlDescending, Header:=Excel.XlYesNoGuess.xlGuess, OrderCustom:=1, MatchCase:=False, Orientation:=Excel.XlSortOrientation.xlSortColumns, SortMethod:=Excel.XlSortMethod.xlPinYin, DataOption1:=Excel.XlSortDataOption.xlSortNormal, DataOption2:=Excel.XlSortDataOption.xlSortNormal, DataOption3:=Excel.XlSortDataOption.xlSortNormal)



                'Sectionﾉｰﾄﾞを生成
                wXMLParentNode = mInstanceIndex.CreateElement("Section")


                ' Every category gets a ProductCategory element, even one that ends up with no
                ' Chapter children.
                For wX = 0 To wCategories.Length - 1

                    wRow = 2
                    wCnt = 0

                    'ProductCategoryﾉｰﾄﾞを生成

                    wChapterNode = mInstanceIndex.CreateElement("ProductCategory")

                    wXMLAttribute = mInstanceIndex.CreateAttribute("CategoryID")
                    wXMLAttribute.Value = wCategories.Item(wX)
                    wChapterNode.Attributes.SetNamedItem(wXMLAttribute)

                    While Len(Trim(.Cells(wRow, 2).Text)) <> 0

                        ' Matching uses the trimmed column-B text against the trimmed value stored
                        ' by AddCategoryNode.
                        If wCategories.Item(wX) = Trim(.Cells(wRow, 2).Text) Then

                            'Chapterノードを生成

                            wChpXMLNode = mInstanceIndex.CreateElement("Chapter")

                            'CNT
                            wXMLAttribute = mInstanceIndex.CreateAttribute("CNT")
                            ' CNT is the zero-based position within the category. For column-B
                            ' rows X, Y, X, category X gets CNT 0 and 1, and Y gets 0.
                            wXMLAttribute.Value = wCnt
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            'NEWSID
                            wXMLAttribute = mInstanceIndex.CreateAttribute("NEWSID")
                            wXMLAttribute.Value = .Cells(wRow, 6).Text
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            'NEWSFILE
                            wXMLAttribute = mInstanceIndex.CreateAttribute("NEWSFILE")
                            ' NEWSFILE is column G with ".xml" appended; for example, "n001"
                            ' becomes "n001.xml".
                            wXMLAttribute.Value = .Cells(wRow, 7).Text + ".xml"
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            'TITLE
                            wXMLAttribute = mInstanceIndex.CreateAttribute("title")
                            wXMLAttribute.Value = .Cells(wRow, 8).Text
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            wXMLAttribute = mInstanceIndex.CreateAttribute("en_title")
                            wXMLAttribute.Value = .Cells(wRow, 9).Text
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            wXMLAttribute = mInstanceIndex.CreateAttribute("zh_title")
                            wXMLAttribute.Value = .Cells(wRow, 10).Text
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)

                            'UPDATE
                            wXMLAttribute = mInstanceIndex.CreateAttribute("Update")
                            ' Column K, the first descending sort key, is stored as the Update
                            ' attribute.
                            wXMLAttribute.Value = .Cells(wRow, 11).Text
                            wChpXMLNode.Attributes.SetNamedItem(wXMLAttribute)


                            'ChapterﾉｰﾄﾞをProductCategoryﾉｰﾄﾞに追加する

                            wChapterNode.AppendChild(wChpXMLNode)

                            wCnt += 1

                        End If

                        wRow += 1

                    End While

                    ' ProductCategoryをSectionに追加する
                    wXMLParentNode.AppendChild(wChapterNode)

                Next

                'SectionﾉｰﾄﾞをBOOKﾉｰﾄﾞに追加する
                wXMLNode = mInstanceIndex.DocumentElement.AppendChild( _
                            wXMLParentNode)

            End With

            ' Section is appended to BOOK after the Category element from AddCategoryNode, so the
            ' saved index holds Category first and then Section.
            AddChapterNodes = 0

        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical _
                        Or MsgBoxStyle.OkOnly, _
                        "AddChapterNodes:" & ex.Message & _
                        "処理を終了します。")
            AddChapterNodes = -1
        End Try
    End Function

End Class
