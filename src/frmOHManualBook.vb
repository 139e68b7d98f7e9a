' Builds one output book folder for each Excel list file found in a chosen folder, using the PDFs
' that each list names. The create button checks the three folder settings and saves them to the
' INI settings. It then calls CreateOHManualBook for each workbook. That method opens the workbook
' through Excel automation and takes the language, book code and title from the file name. It
' copies each listed PDF into the book's HTML folder and records it in the INDEX XML held in the
' shared xDoc field. Messages collect in Errs and are written to Err.txt at the end of the run,
' between the start lines from SetFErrs and the end lines from SetEErrs.
Imports System.IO
Imports System.Text
Imports System.Xml
Public Class frmOHManualBook
    Dim m_OHXLSFolder As String
    Dim m_OutFolder As String
    ''' <summary>
    ''' Header lines for Err.txt. SetFErrs resizes and refills this on every run, so its length
    ''' follows the current PDF folder count.
    ''' </summary>
    Dim FErrs() As String
    'End step Error Message
    Dim EErrs(3) As String
    ''' <summary>
    ''' INDEX document for the book being built. CreateIndexDoc replaces it through its ByRef
    ''' argument, and CreateOHManualBook sets it to Nothing once a book is finished.
    ''' </summary>
    Dim xDoc As System.Xml.XmlDocument

    ''' <summary>
    ''' Sizes FErrs to the PDF folder count plus four lines. With two folders it holds 6 lines: the
    ''' banner, the Excel folder, the output folder, one line for each PDF folder at indexes 3 and
    ''' 4, and the separator at index 5. With none it holds 5 lines, and index 3 says no folder was
    ''' given.
    ''' </summary>
    Private Sub SetFErrs()
        If m_PDFFolders.Length > 0 Then
            ReDim FErrs(m_PDFFolders.Length + 3)
        Else
            ReDim FErrs(4)
        End If
        'Start step Error Message
        FErrs(0) = "-------< 分解要領書ﾌﾞｯｸ作成処理開始 >-------" & Today() & [Space](1) & TimeOfDay()
        FErrs(1) = "分解要領書一覧Excelフォルダ：" & m_OHXLSFolder
        FErrs(2) = "出力先フォルダ：" & m_OutFolder
        If m_PDFFolders.Length > 0 Then
            Dim J As Long
            ' J counts from 1 so the log numbers the folders from 1, which is why the folder index
            ' is J - 1 and the line index is 2 + J.
            For J = 1 To m_PDFFolders.Length
                FErrs(2 + J) = "分解要領書PDFファイル用フォルダ" & CStr(J) & "：" & m_PDFFolders.Folders(J - 1).FolderName
            Next J
            FErrs(m_PDFFolders.Length + 3) = "------------------------------------------------------------------------"
        Else
            FErrs(3) = "分解要領書PDFファイル用フォルダ：指定なし"
            FErrs(4) = "------------------------------------------------------------------------"
        End If
    End Sub
    ''' <summary>
    ''' Builds the closing block of Err.txt: a separator, the end banner with the date and time, and
    ''' two blank lines.
    ''' </summary>
    Private Sub SetEErrs()
        'End step Error Message
        EErrs(0) = "------------------------------------------------------------------------"
        EErrs(1) = "-------< 分解要領書ﾌﾞｯｸ作成処理終了 >-------" & Today() & [Space](1) & TimeOfDay()
        EErrs(2) = " "
        EErrs(3) = " "
    End Sub

    ''' <summary>
    ''' Runs one full build. The checks below return before any state changes. Only after they pass
    ''' are the settings saved, the controls locked and every workbook processed. The Finally block
    ''' always unlocks the form and writes Err.txt, even when the loop throws.
    ''' </summary>
    Private Sub btnCreateOHMBook_Click(sender As Object, e As EventArgs) Handles btnCreateOHMBook.Click
        Dim Msg() As String
        Dim I As Long
        Dim Lp As Integer
        If Len(Trim(txtOHXLSFolder.Text)) = 0 Then
            MessageBox.Show("分解要領書Excelﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtOHXLSFolder.Focus()
            Exit Sub
        End If
        If Directory.Exists(txtOHXLSFolder.Text) Then
            m_OHXLSFolder = txtOHXLSFolder.Text
        Else
            MessageBox.Show("指定された出力先ﾌｫﾙﾀﾞは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtOHXLSFolder.Focus()
            Exit Sub
        End If
        If Len(Trim(txtOutFolder.Text)) = 0 Then
            MessageBox.Show("出力先ﾌｫﾙﾀﾞが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtOutFolder.Focus()
            Exit Sub
        End If
        If Directory.Exists(txtOutFolder.Text) Then
            m_OutFolder = txtOutFolder.Text
        Else
            MessageBox.Show("指定された出力先ﾌｫﾙﾀﾞは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtOutFolder.Focus()
            Exit Sub
        End If
        ' When the INI PDF folder value is empty, form load still creates one entry with an empty
        ' name, so this check on Folders(0) is what rejects that case.
        If Len(Trim(m_PDFFolders.Folders(0).FolderName)) = 0 Or m_PDFFolders.Length = 0 Then
            MessageBox.Show("分解要領書用PDFﾌｧｲﾙが存在するﾌｫﾙﾀﾞが指定されていません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtOutFolder.Focus()
            Exit Sub
        End If
        Try
            '初期表示として保持
            clsAftamaini.CREATEOHMXLSFOLDER = txtOHXLSFolder.Text
            clsAftamaini.CREATEOHMXLSOUTFOLDER = txtOutFolder.Text
            ' The settings are saved before the build starts, so the next form load shows these
            ' folders even if the build later fails.
            clsAftamaini.UpdateINIFile()
            m_OHXLSFolder = txtOHXLSFolder.Text
            m_OutFolder = txtOutFolder.Text
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The message list is emptied at the start of each run, so Err.txt only holds this
            ' run's messages.
            Errs.Length = 0
            ReDim Errs.msg_Dat(Errs.Length)
            SetFErrs()
            ' The inputs and buttons are disabled while books are built, so no setting can change
            ' and no second run can start partway through. Finally turns them back on.
            txtOHXLSFolder.Enabled = False
            txtOutFolder.Enabled = False
            btnCreateOHMBook.Enabled = False
            btnEnd.Enabled = False
            btnSetPLFolder.Enabled = False
            btnSetSRC.Enabled = False

            ToolStripStatusLabel1.Text = "分解要領書Excelﾌｧｲﾙ一覧の取得中..."
            Me.Refresh()
            ' The "*.xls*" pattern returns .xlsx files as well as .xls, on every platform. Every
            ' match becomes one book.
            m_OHXLSFiles = Directory.GetFiles(txtOHXLSFolder.Text, "*.xls*", SearchOption.TopDirectoryOnly)
            ' CreateOHManualBook logs its own failures and returns, so one bad workbook does not
            ' stop the rest. Only errors raised outside it reach the Catch below.
            For I = 0 To m_OHXLSFiles.Length - 1
                ToolStripStatusLabel1.Text = "分解要領書ﾌﾞｯｸ作成中(" & I + 1 & "/" & m_OHXLSFiles.Length & ")  ﾌｧｲﾙ名:" & System.IO.Path.GetFileName(m_OHXLSFiles(I))
                AddMessage(Errs, "0", 10000, "")
                AddMessage(Errs, "0", 10000, "(" & I + 1 & "/" & m_OHXLSFiles.Length & ")  ﾌｧｲﾙ名:" & System.IO.Path.GetFileName(m_OHXLSFiles(I)))

                CreateOHManualBook(m_OHXLSFiles(I))
                AddMessage(Errs, "0", 10000, "--------------------------------------------------------------------------------------------------")
            Next I

        Catch ex As Exception
            MessageBox.Show("分解要領書ﾌﾞｯｸ作成処理で問題が発生しました。" & ex.Message, "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            txtOHXLSFolder.Enabled = True
            txtOutFolder.Enabled = True
            btnCreateOHMBook.Enabled = True
            btnEnd.Enabled = True
            btnSetPLFolder.Enabled = True
            btnSetSRC.Enabled = True
            ' Msg starts with one element, and ArrangeMessage receives it together with the
            ' header, body and footer arrays to produce the lines written below.
            ReDim Msg(0)
            'End Step Error Message
            SetEErrs()

            Lp = ArrangeMessage(Errs, FErrs, EErrs, Msg)
            ' Any earlier Err.txt is deleted, so the file always holds a single run's log.
            If IO.File.Exists(m_OHXLSFolder & "\Err.txt") Then IO.File.Delete(m_OHXLSFolder & "\Err.txt")
            If Directory.Exists(m_OHXLSFolder) Then
                ' Shift_JIS encoding is used so the Japanese message text is written in that
                ' encoding instead of the StreamWriter default.
                Dim sw As New System.IO.StreamWriter(m_OHXLSFolder & "\Err.txt", False, Encoding.GetEncoding("shift_jis"))

                For I = 0 To UBound(Msg)
                    sw.WriteLine(Msg(I))
                Next I

                sw.Close()
                sw.Dispose()
                sw = Nothing
            End If
            ToolStripStatusLabel1.Text = ""
            Me.Refresh()
            ' The completion message is shown even after the Catch has reported an error, because
            ' it runs in Finally.
            MessageBox.Show("分解要領書ﾌﾞｯｸ作成処理終了しました。", "処理終了", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the saved folders into the text boxes and rebuilds m_PDFFolders from the INI setting.
    ''' The create button depends on that list being filled.
    ''' </summary>
    Private Sub frmOHManualBook_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Lst() As String
        Dim I As Long
        '基本情報の読み込み
        clsAftamaini.LoadINIFile()
        m_OHXLSFolder = clsAftamaini.CREATEOHMXLSFOLDER
        m_OutFolder = clsAftamaini.CREATEOHMXLSOUTFOLDER
        txtOHXLSFolder.Text = m_OHXLSFolder
        txtOutFolder.Text = m_OutFolder
        m_PDFFolders.Length = 0
        ReDim m_PDFFolders.Folders(0)
        ' A value of "C:\A;C:\B" gives two entries. An empty value gives one entry with an empty
        ' name.
        Lst = Split(clsAftamaini.PDFFOLDER, ";")
        With m_PDFFolders
            .Length = 0
            For I = 0 To UBound(Lst)
                ' The array is grown by one for each entry, so Folders stays exactly Length
                ' elements long.
                ReDim Preserve .Folders(.Length)
                .Folders(.Length).FolderName = Lst(I)
                .Length += 1
            Next I
        End With
        ToolStripStatusLabel1.Text = ""
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' When the text box has a path, the dialog opens at it. DirectoryInfo.FullName turns a
    ''' relative path into a full one. An invalid path throws, and the error is shown in the Catch.
    ''' </summary>
    Private Sub btnSetPLFolder_Click(sender As Object, e As EventArgs) Handles btnSetPLFolder.Click
        Try
            Dim d As DirectoryInfo
            If txtOHXLSFolder.Text.Trim.Length > 0 Then
                d = New DirectoryInfo(txtOHXLSFolder.Text)
            Else
                d = Nothing
            End If
            With Me.FolderBrowserDialog1
                .Description = "分解要領書一覧Excelﾌｧｲﾙ保存ﾌｫﾙﾀﾞの設定"
                If Not d Is Nothing Then .SelectedPath = d.FullName
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtOHXLSFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub

    Private Sub btnSetSRC_Click(sender As Object, e As EventArgs) Handles btnSetSRC.Click
        Try
            Dim d As DirectoryInfo
            If txtOutFolder.Text.Trim.Length > 0 Then
                d = New DirectoryInfo(txtOutFolder.Text)
            Else
                d = Nothing
            End If
            With Me.FolderBrowserDialog1
                .Description = "出力先ﾌｫﾙﾀﾞの設定"
                If Not d Is Nothing Then .SelectedPath = d.FullName
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtOutFolder.Text = .SelectedPath

                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try

    End Sub

    ''' <summary>
    ''' Builds one book from one workbook. The file name gives the book code, language and title.
    ''' Each row from row 2 names a PDF number in column 1 and the title parts in columns 2 and 3.
    ''' Any row error marks the whole book as failed. The folder is then deleted and no INDEX is
    ''' saved, but the remaining rows are still checked so every problem is logged.
    ''' </summary>
    Private Sub CreateOHManualBook(xlsFile As String)
        '分解要領書ﾌﾞｯｸの作成
        '入力項目：分解要領書一覧Excelﾌｧｲﾙ
        '出力：分解要領書ﾌﾞｯｸフォルダ＆必要ファイル

        Dim oXL As Object
        Dim oXlBook As Microsoft.Office.Interop.Excel.Workbook
        Dim BookCode As String
        Dim Jtitle As String
        Dim Etitle As String
        Dim Ctitle As String
        Try
            Dim oXLSheet As Microsoft.Office.Interop.Excel.Worksheet
            Dim LangCode As String
            Dim BookTitle As String
            Dim iRet As Integer
            If File.Exists(xlsFile) Then
                ' Excel is started late-bound. The Finally block closes the workbook and quits
                ' Excel whatever the outcome.
                oXL = CreateObject("Excel.Application")
                oXL.Workbooks.Open(xlsFile)
                oXlBook = oXL.ActiveWorkbook
                oXLSheet = oXlBook.Worksheets(1)
            Else
                ' A missing file is logged and skipped. Excel is never started in this case, so
                ' Finally has nothing to close.
                AddMessage(Errs, "0", MsgBoxStyle.Information, "分解要領書Excelﾌｧｲﾙがありませんでした。ﾌｧｲﾙ名：" & xlsFile)
                Exit Sub
            End If
            Dim Lp As Integer
            Dim xNode As XmlNode
            Dim attr As XmlAttribute
            Dim I As Long
            Dim wPDFFile As String
            Dim wError As Boolean
            'Get LangCode、Book code、BookTitle

            LangCode = GetLangCode(xlsFile)
            ' For "ABC123JA_x_Title.xlsx" the parts are "ABC123JA", "x" and "Title". The language
            ' code is "JA", the book code is "ABC123JA", and the book title is "ABC123 Title".
            BookCode = GetBookCode(xlsFile)
            BookTitle = GetBookTitle(xlsFile)
            If Len(Trim(LangCode)) = 0 Or Len(Trim(BookCode)) = 0 Or Len(Trim(BookTitle)) = 0 Then
                AddMessage(Errs, "0", MsgBoxStyle.Critical, "BOOKｺｰﾄﾞ関連ﾃﾞｰﾀに問題があります。分解要領書Excelﾌｧｲﾙ名を確認してください。")
                Exit Sub
            End If
            ' For example, a 25-character book code is cut to its first 20 characters, and that
            ' shorter value becomes the folder name.
            If Len(Trim(BookCode)) > 20 Then
                AddMessage(Errs, "0", MsgBoxStyle.Information, "BOOKｺｰﾄﾞの長さは最大20文字です。20文字をﾌｫﾙﾀﾞ名としました。" & BookCode & "→" & Strings.Left(BookCode, 20))
                BookCode = Strings.Left(BookCode, 20)
            End If
            If Not CheckName(BookCode) Then
                AddMessage(Errs, "0", MsgBoxStyle.Critical, "BOOKｺｰﾄﾞに半角英数字、「-」「_」以外が使用されています。確認してください。")
                Exit Sub
            End If
            '出力先フォルダの作成
            If Directory.Exists(m_OutFolder & "\" & BookCode) Then
                ' An existing book folder is removed so a rebuild starts empty. A non-zero result
                ' from DeleteFolder is turned into an IOException, which the first Catch reports
                ' as a folder delete or create problem.
                If DeleteFolder(m_OutFolder & "\" & BookCode, True) <> 0 Then Throw New IOException()
            End If
            Directory.CreateDirectory(m_OutFolder & "\" & BookCode)
            Directory.CreateDirectory(m_OutFolder & "\" & BookCode & "\HTML")
            '------------------------- INDEX.xmlの作成  --------------------
            iRet = CreateIndexDoc(xDoc, BookTitle)
            ' CreateIndexDoc has already logged its own error here, so the book is skipped without
            ' another message.
            If iRet <> 0 Then Exit Sub
            '---------------------------------------------------------------
            '---------------------------------------------------------------
            With oXLSheet
                ' Rows are read from row 2 until the first row whose column 1 is blank. A blank
                ' row in the middle of the sheet ends the list.
                Lp = 2 'row=2からがデータ
                wError = False
                Do While Len(Trim(.Cells(Lp, 1).Text)) > 0
                    If Lp = 2 Then
                        '言語コード
                    End If

                    If Len(Trim(.Cells(Lp, 1).Text)) > 0 Then
                        If CheckName(Trim(.Cells(Lp, 1).Text)) Then
                            wPDFFile = ""
                            For I = 0 To m_PDFFolders.Length - 1
                                ' Dir looks for "<number>_*.pdf" in each PDF folder in the listed
                                ' order, and the first folder with a match wins. For example,
                                ' "P001_rev2.pdf" is copied into HTML as "P001.pdf", the same name
                                ' that id_p records.
                                wPDFFile = Dir(m_PDFFolders.Folders(I).FolderName & "\" & Trim(.Cells(Lp, 1).Text) & "_*.pdf")
                                If wPDFFile <> "" Then
                                    wPDFFile = m_PDFFolders.Folders(I).FolderName & "\" & wPDFFile
                                    Exit For
                                End If
                            Next I
                            If Len(Trim(wPDFFile)) > 0 Then
                                '存在する
                                FileCopy(wPDFFile, m_OutFolder & "\" & BookCode & "\HTML\" & Trim(.Cells(Lp, 1).Text) & ".pdf")
                                ' Each title is column 3, a space, then column 2. JA fills only
                                ' the Japanese title, EN also fills the English one, and ZH fills
                                ' all three.
                                Select Case LangCode
                                    Case "JA"
                                        '日本語
                                        Jtitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text
                                        Etitle = ""
                                        Ctitle = ""
                                    Case "EN"
                                        '英語
                                        Jtitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text
                                        Etitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text
                                        Ctitle = ""
                                    Case "ZH"
                                        '中国語
                                        Jtitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text
                                        Etitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text
                                        Ctitle = .Cells(Lp, 3).Text + Space(1) + .Cells(Lp, 2).Text

                                End Select
                                'INDEX へ書き込み
                                xNode = xDoc.CreateElement("PageItem")
                                attr = xDoc.CreateAttribute("id_p")
                                attr.Value = Trim(.Cells(Lp, 1).Text) & ".pdf"
                                xNode.Attributes.SetNamedItem(attr)
                                attr = xDoc.CreateAttribute("ja_title")
                                attr.Value = Jtitle
                                xNode.Attributes.SetNamedItem(attr)
                                attr = xDoc.CreateAttribute("en_title")
                                attr.Value = Etitle
                                xNode.Attributes.SetNamedItem(attr)
                                attr = xDoc.CreateAttribute("zh_title")
                                attr.Value = Ctitle
                                xNode.Attributes.SetNamedItem(attr)
                                xDoc.DocumentElement.AppendChild(xNode)
                            Else
                                AddMessage(Errs, "0", MsgBoxStyle.Critical, "PDFﾌｧｲﾙが存在しないようです。確認してください。ﾌﾞｯｸｺｰﾄﾞ：" + BookCode + "  PDFﾌｧｲﾙ名：" + .Cells(Lp, 1).Text + "_***.pdf")
                                ' The row is marked as failed, and the loop goes on so later rows
                                ' are still checked and logged.
                                wError = True
                            End If
                        Else
                            AddMessage(Errs, "0", MsgBoxStyle.Critical, "PDF File No.に半角英数字、「-」「_」以外が使用されています。確認してください。")
                            wError = True
                        End If
                    End If
                    Lp += 1
                Loop
            End With
            ' The INDEX is saved as "<code>@INDEX.xml" and the skipindex file is written only when
            ' every row succeeded.
            If Not wError Then
                If Not IsNothing(xDoc) Then
                    xDoc.Save(m_OutFolder & "\" & BookCode & "\" & BookCode & "@INDEX.xml")
                    CreateTextFile(m_OutFolder & "\" & BookCode & "\skipindex", iRet)
                End If
                AddMessage(Errs, "0", MsgBoxStyle.Information, "ブックが作成されました。")
            Else
                ' A failed book's partly filled folder is removed, so no incomplete book is left
                ' in the output folder.
                If Directory.Exists(m_OutFolder & "\" & BookCode) Then
                    Call DeleteFolder(m_OutFolder & "\" & BookCode, True)
                End If
                AddMessage(Errs, "0", MsgBoxStyle.Information, "ブックは作成されませんでした。")
            End If
            xDoc = Nothing
        Catch ex1 As System.IO.IOException
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書ﾌﾞｯｸ出力先ﾌｫﾙﾀﾞ削除＆作成処理で問題が発生しました。ﾌｫﾙﾀﾞ名：" & m_OutFolder & "\" & BookCode & " " & ex1.Message)
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書ﾌﾞｯｸ作成で問題が発生しました。 ﾌｧｲﾙ名：" & xlsFile & " " & ex.Message)

        Finally
            ' Alerts are turned off before closing, so Close and Quit do not stop on a save prompt
            ' for the workbook.
            If oXL IsNot Nothing Then
                With oXL
                    .DisplayAlerts = False
                End With
            End If
            If oXlBook IsNot Nothing Then oXlBook.Close()
            If oXL IsNot Nothing Then oXL.Application.Quit()
            oXlBook = Nothing
            oXL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the last two characters of the first "_" part, in upper case. "abc123ja_x_T" gives
    ''' "JA". An empty name gives "".
    ''' </summary>
    Private Function GetLangCode(wFile As String) As String
        Dim wStr As String
        Dim Lst() As String
        GetLangCode = ""
        wStr = System.IO.Path.GetFileNameWithoutExtension(wFile)
        Lst = Split(wStr, "_")
        If UBound(Lst) = 0 And Len(Trim(Lst(0))) = 0 Then
            GetLangCode = ""
        Else
            GetLangCode = StrConv(Strings.Right(Trim(Lst(0)), 2), vbUpperCase)
        End If
    End Function
    Private Function GetBookCode(wFile As String) As String
        Dim wStr As String
        Dim Lst() As String
        GetBookCode = ""
        wStr = System.IO.Path.GetFileNameWithoutExtension(wFile)
        Lst = Split(wStr, "_")
        If UBound(Lst) = 0 And Len(Trim(Lst(0))) = 0 Then
            GetBookCode = ""
        Else
            GetBookCode = Lst(0)
        End If
    End Function
    ''' <summary>
    ''' Needs at least three "_" parts and otherwise returns "". It drops the two-character language
    ''' suffix from the first part and joins the third part after a space. The second part is
    ''' ignored.
    ''' </summary>
    Private Function GetBookTitle(wFile As String) As String
        Dim wStr As String
        Dim Lst() As String
        GetBookTitle = ""
        wStr = System.IO.Path.GetFileNameWithoutExtension(wFile)
        Lst = Split(wStr, "_")
        If UBound(Lst) < 2 Then
        Else
            GetBookTitle = Mid(Lst(0), 1, Len(Trim(Lst(0))) - 2) & Space(1) & Lst(2)
        End If
    End Function
    ''' <summary>
    ''' Deletes the folder through Scripting.FileSystemObject. It returns 0 on success or the error
    ''' number from Err, because On Error Resume Next turns any failure into that return value.
    ''' </summary>
    Public Function DeleteFolder(ByVal Folder As String, ByVal force As Boolean) As Integer
        On Error Resume Next
        Dim obj As Object
        obj = CreateObject("Scripting.FileSystemObject")
        If force = True Then
            obj.DeleteFolder(Folder, True)
        Else
            obj.DeleteFolder(Folder, False)
        End If
        DeleteFolder = Err.Number
        Err.Clear()
        obj = Nothing
    End Function
    ''' <summary>
    ''' Returns 0 when the folder is created. Otherwise the handler at L0 returns the error number.
    ''' </summary>
    Public Function CreateFolder(ByVal Folder As String) As Integer
        On Error GoTo L0
        CreateFolder = 0
        Dim obj As Object
        obj = CreateObject("Scripting.FileSystemObject")
        obj.CreateFolder(Folder)
        obj = Nothing
        Exit Function
L0:
        If Err.Number <> 0 Then
            CreateFolder = Err.Number
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Creates a new document whose Book root carries the book title in all three title attributes.
    ''' It returns 0 on success, or logs the error and returns -1.
    ''' </summary>
    Private Function CreateIndexDoc(ByRef wDoc As XmlDocument, BookTitle As String) As Integer

        Try
            wDoc = New XmlDocument

            Dim xNode As XmlNode
            Dim attr As XmlAttribute
            Dim xmlformat As XmlProcessingInstruction

            xNode = wDoc.CreateElement("Book")
            attr = wDoc.CreateAttribute("ja_title")
            attr.Value = BookTitle
            xNode.Attributes.SetNamedItem(attr)
            attr = wDoc.CreateAttribute("en_title")
            attr.Value = BookTitle
            xNode.Attributes.SetNamedItem(attr)

            attr = wDoc.CreateAttribute("zh_title")
            attr.Value = BookTitle
            xNode.Attributes.SetNamedItem(attr)
            wDoc.AppendChild(xNode)
            ' The XML declaration is inserted before the root, which was appended first, so the
            ' document starts with it when saved.
            xmlformat = wDoc.CreateProcessingInstruction("xml", "version =""1.0""" & [Space](1) & "encoding=""utf-8""")
            wDoc.InsertBefore(xmlformat, wDoc.ChildNodes.Item(0))
            CreateIndexDoc = 0
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CreateInstanceIndex:" & ex.Message & " 処理を終了します。")
            CreateIndexDoc = -1
        End Try
    End Function
    ''' <summary>
    ''' Returns False at the first character outside ASCII letters, digits, "-" and "_". "AB-1_c"
    ''' passes, while "AB 1" fails at the space. An empty string passes because the loop never runs.
    ''' </summary>
    Private Function CheckName(wStr As String) As Boolean
        Dim strChar As String
        Dim I As Long
        CheckName = True
        For I = 1 To Len(wStr)
            strChar = Mid(wStr, I, 1)
            If strChar Like "[-_A-Za-z0-9]" Then
            Else
                CheckName = False
                Exit For
            End If
        Next I

    End Function
End Class
