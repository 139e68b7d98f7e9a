' Builds a maintenance-manual "book" from a folder of XML files: an index XML, copied print PDFs,
' and copies of the XML and image files. The three folders come from the INI settings and are
' saved back to them. The create button drives everything. It checks the folders and builds the
' index document in xDoc. Each XML file is then loaded into wDoc, and the head1–head3 children of
' every story element are read. The current titles and ids live in m_Heads/m_HeadsID, so
' AddHeadNode can nest each Chapter under the Chapter whose id is the previous level's id. Results
' and errors go to Errs, and the Finally block writes them to Err.txt.
Imports System.IO
Imports System.Xml
Imports System.Text
Public Class frmCreateMMManualBook

    ''' <summary>
    ''' These hold the validated folder paths. The helper methods build their paths from these
    ''' fields, not from the text boxes, so the click handler must set them first.
    ''' </summary>
    Private m_InFolder As String
    Private m_OutFolder As String
    Private m_PDFFolder As String
    ''' <summary>
    ''' Slot 0 holds the input folder name and slots 1–3 hold the titles of the current
    ''' head1/head2/head3. Slots 4 and 5 are only ever cleared. These values carry over from one XML
    ''' file to the next and are reset only at the start of a run.
    ''' </summary>
    Dim m_Heads() As String = New String(5) {}
    ''' <summary>
    ''' These are the ids of the current headings, by level. AddHeadNode finds a level-n heading's
    ''' parent by matching m_HeadsID(n-1) against existing Chapter ids.
    ''' </summary>
    Dim m_HeadsID() As String = New String(5) {}
    ''' <summary>
    ''' This is the text before the first underscore of the input folder name. It names the output
    ''' subfolder and the index file. For example, a folder "M123_Engine" gives "M123".
    ''' </summary>
    Dim m_BOOKID As String
    ''' <summary>
    ''' These are the five header lines of the log, and EErrs holds the four footer lines. Both are
    ''' passed to ArrangeMessage along with Errs.
    ''' </summary>
    Private FErrs() As String = New String(4) {} '-- ﾌｧｲﾙ出力用
    Private EErrs() As String = New String(3) {}
    ''' <summary>
    ''' xDoc is the index being built across all input files. wDoc holds only the file currently
    ''' being read and is released after each one.
    ''' </summary>
    Private xDoc As XmlDocument
    Private wDoc As XmlDocument
    ''' <summary>
    ''' The saved folders are shown on load. They are written back to the INI only after the create
    ''' button has validated them.
    ''' </summary>
    Private Sub frmCreateMMManualBook_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        clsAftamaini.LoadINIFile()

        m_InFolder = clsAftamaini.CREATEMMINFOLDER
        m_PDFFolder = clsAftamaini.CREATEMMPDFFOLDER
        m_OutFolder = clsAftamaini.CREATEMMOUTFOLDER

        txtInFolder.Text = m_InFolder
        txtPDFFolder.Text = m_PDFFolder
        txtOutFolder.Text = m_OutFolder

        ToolStripStatusLabel1.Text = ""
        Refresh() '---02REF
    End Sub
    ''' <summary>
    ''' Opens the folder browser at the text box's current path when it is not blank. DirectoryInfo
    ''' resolves a relative path to a full one. An invalid path raises an exception, which is shown
    ''' as a message box.
    ''' </summary>
    Private Sub btnGetInFolder_Click(sender As Object, e As EventArgs) Handles btnGetInFolder.Click
        Try
            Dim wDir As DirectoryInfo
            If txtInFolder.Text.Trim.Length > 0 Then
                wDir = New DirectoryInfo(txtInFolder.Text)
            Else
                wDir = Nothing
            End If
            With FolderBrowserDialog1
                .Description = "整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞの設定"
                If Not wDir Is Nothing Then .SelectedPath = wDir.FullName
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtInFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as the input-folder button, for the print PDF folder.
    ''' </summary>
    Private Sub btnGetPDFFolder_Click(sender As Object, e As EventArgs) Handles btnGetPDFFolder.Click
        Try
            Dim wDir As DirectoryInfo
            If txtPDFFolder.Text.Trim.Length > 0 Then
                wDir = New DirectoryInfo(txtPDFFolder.Text)
            Else
                wDir = Nothing
            End If
            With FolderBrowserDialog1
                .Description = "印刷用PDFﾌｫﾙﾀﾞの設定"
                If Not wDir Is Nothing Then .SelectedPath = wDir.FullName
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtPDFFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as the input-folder button, for the output folder.
    ''' </summary>
    Private Sub btnGetOutFolder_Click(sender As Object, e As EventArgs) Handles btnGetOutFolder.Click
        Try
            Dim wDir As DirectoryInfo
            If txtOutFolder.Text.Trim.Length > 0 Then
                wDir = New DirectoryInfo(txtOutFolder.Text)
            Else
                wDir = Nothing
            End If
            With FolderBrowserDialog1
                .Description = "出力先ﾌｫﾙﾀﾞの設定"
                If Not wDir Is Nothing Then .SelectedPath = wDir.FullName
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtOutFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
    ''' <summary>
    ''' Records the start time and the three folders. It must run after the m_ fields are refreshed
    ''' so that the log shows the paths actually used.
    ''' </summary>
    Private Sub SetFErrs()
        FErrs(0) = "-------< 整備ﾏﾆｭｱﾙﾌﾞｯｸ作成処理開始 >-------" &
            CStr(Today()) & Space(1) & CStr(TimeOfDay)
        FErrs(1) = "整備ﾏﾆｭｱﾙ入力フォルダ：" & m_InFolder
        FErrs(2) = "印刷用PDFフォルダ：" & m_PDFFolder
        FErrs(3) = "整備ﾏﾆｭｱﾙ出力先フォルダ：" & m_OutFolder
        FErrs(4) = "------------------------------------------------------------------------"

    End Sub
    ''' <summary>
    ''' Builds the footer with the end time. It is called only when the run reaches the end of the
    ''' Try block.
    ''' </summary>
    Private Sub SetEErrs()
        EErrs(0) = "------------------------------------------------------------------------"
        EErrs(1) = "-------< 整備ﾏﾆｭｱﾙﾌﾞｯｸ作成処理終了 >-------" &
            CStr(Today()) & Space(1) & CStr(TimeOfDay)
        EErrs(2) = " "
        EErrs(3) = " "
    End Sub
    ''' <summary>
    ''' Validates the folders, saves them, builds the book, and always writes the log from the
    ''' Finally block once the Try block is entered.
    ''' </summary>
    Private Sub btnCreateMMBook_Click(sender As Object, e As EventArgs) Handles btnCreateMMBook.Click
        Dim wMSG As String
        Dim wStr() As String
        Dim iRtn As Integer
        '整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞのチェック
        If Len(Trim(txtInFolder.Text)) = 0 Then
            MessageBox.Show("整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtInFolder.Focus()
            Exit Sub
        End If

        If System.IO.Directory.Exists(txtInFolder.Text) Then
            m_InFolder = txtInFolder.Text
        Else
            MessageBox.Show("指定された整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞは存在しません。確認してください。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtInFolder.Focus()
            Exit Sub
        End If

        '印刷用PDFﾌｫﾙﾀﾞのチェック
        If Len(Trim(txtPDFFolder.Text)) = 0 Then
            MessageBox.Show("印刷用PDFﾌｫﾙﾀﾞが設定されていません。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtPDFFolder.Focus()
            Exit Sub
        End If

        If System.IO.Directory.Exists(txtPDFFolder.Text) Then
            m_PDFFolder = txtPDFFolder.Text
        Else
            MessageBox.Show("指定された印刷用PDFﾌｫﾙﾀﾞは存在しません。確認してください。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtPDFFolder.Focus()
            Exit Sub
        End If

        '出力用フォルダのチェック
        If Len(Trim(txtOutFolder.Text)) = 0 Then
            MessageBox.Show("出力先ﾌｫﾙﾀﾞが設定されていません。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtOutFolder.Focus()
            Exit Sub
        End If

        If System.IO.Directory.Exists(txtOutFolder.Text) Then
            m_OutFolder = txtOutFolder.Text
        Else
            MessageBox.Show("指定された出力先ﾌｫﾙﾀﾞは存在しません。確認してください。",
                "ｴﾗｰ", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            txtOutFolder.Focus()
            Exit Sub
        End If

        Try
            m_InFolder = txtInFolder.Text
            m_PDFFolder = txtPDFFolder.Text
            m_OutFolder = txtOutFolder.Text

            ' The folders are saved to the INI before any work starts, so they persist even if the
            ' build later fails.
            clsAftamaini.CREATEMMINFOLDER = Trim(txtInFolder.Text)
            clsAftamaini.CREATEMMPDFFOLDER = Trim(txtPDFFolder.Text)
            clsAftamaini.CREATEMMOUTFOLDER = Trim(txtOutFolder.Text)
            clsAftamaini.UpdateINIFile()

            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            ' wStr(0) becomes the book id and wStr(1) goes into the index title. For example,
            ' "M123_Engine" gives the id "M123" and the title "M123 Engine". A name with no
            ' underscore makes wStr(1) throw, and the Catch reports it.
            wStr = Strings.Split(Path.GetFileName(m_InFolder), "_")
            m_BOOKID = wStr(0)
            ' Clears the message list before the run so that Errs.Length = 0 at the end means
            ' nothing was reported.
            Errs.Length = 0
            ReDim Errs.msg_Dat(Errs.Length)

            '-------------< メッセージ格納処理 >
            SetFErrs()

            ' Controls stay disabled for the whole run. The Finally block re-enables them on every
            ' path out of the Try block.
            txtInFolder.Enabled = False
            txtOutFolder.Enabled = False
            txtPDFFolder.Enabled = False
            btnCreateMMBook.Enabled = False
            btnEnd.Enabled = False
            btnGetInFolder.Enabled = False
            btnGetOutFolder.Enabled = False
            btnGetPDFFolder.Enabled = False
            ToolStripStatusLabel1.Text = "整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ一覧の取得中..."
            Refresh() '---02REF

            ' Only top-level *.xml files are read. The Err.txt file written later into this folder
            ' never matches the pattern.
            m_MMXMLFiles = Directory.GetFiles(m_InFolder, "*.xml", SearchOption.TopDirectoryOnly)
            If m_MMXMLFiles.Length > 0 Then   '-- 見つかった場合
                ' CreateIndexDoc replaces xDoc through ByRef. On failure the handler exits, but
                ' the Finally block still writes the log.
                iRtn = CreateIndexDoc(xDoc, wStr(0) & " " & wStr(1))
                If iRtn <> 0 Then Exit Sub
                For i = 0 To UBound(m_Heads)
                    m_Heads(i) = ""
                Next
                ' GetFileNameWithoutExtension treats the last dot as an extension, so a folder
                ' named "M123_Eng.v2" is stored as "M123_Eng". The heading ids are not cleared
                ' here.
                m_Heads(0) = Path.GetFileNameWithoutExtension(m_InFolder)

            Else
                ' With no XML files the run stops with only this message, which still reaches
                ' Err.txt through the Finally block.
                AddMessage(Errs, "0", MsgBoxStyle.Information, "指定したﾌｫﾙﾀﾞに整備ﾏﾆｭｱﾙXMLﾌｧｲﾙは1つもありませんでした。確認してください。")
                Exit Sub
            End If
            ' A missing PDF is only noted. The run continues, and CopyPrintPDF then finds no match
            ' and copies nothing.
            m_MMPDFFiles = Directory.GetFiles(txtPDFFolder.Text, "*.pdf", SearchOption.TopDirectoryOnly)
            If m_MMPDFFiles.Length = 0 Then
                AddMessage(Errs, "0", MsgBoxStyle.Information, "指定した印刷PDFﾌｫﾙﾀﾞにPDFﾌｧｲﾙは1つもありませんでした。確認してください。")
            End If
            ' The folders are created parent first, because FileSystemObject.CreateFolder makes
            ' one level at a time and fails if the parent is missing.
            If Not Directory.Exists(m_OutFolder & "\" & m_BOOKID) Then
                CreateFolder(m_OutFolder & "\" & m_BOOKID)
            End If
            If Not Directory.Exists(m_OutFolder & "\" & m_BOOKID & "\HTML") Then
                CreateFolder(m_OutFolder & "\" & m_BOOKID & "\HTML")
            End If
            If Not Directory.Exists(m_OutFolder & "\" & m_BOOKID & "\PDF") Then
                CreateFolder(m_OutFolder & "\" & m_BOOKID & "\PDF")
            End If
            ' iRtn is overwritten on each pass. After the loop it holds the last file's result: 0,
            ' or -1 if that file failed to load.
            For i = 0 To m_MMXMLFiles.Length - 1
                ToolStripStatusLabel1.Text = "整備ﾏﾆｭｱﾙﾌﾞｯｸ作成中(" & CStr(i + 1) & "/" & CStr(m_MMXMLFiles.Length) & ")  ﾌｧｲﾙ名:" & System.IO.Path.GetFileName(m_MMXMLFiles(i))
                Refresh() '--- 02REF
                iRtn = CreateMMManualBook(m_MMXMLFiles(i), m_BOOKID, wMSG)
            Next
            ToolStripStatusLabel1.Text = "整備ﾏﾆｭｱﾙ目次ﾌｧｲﾙ保存中"
            Refresh() '--- 02REF
            ' The index is saved as <out>\<BOOKID>\<BOOKID>@INDEX.xml only after every file has
            ' added its chapters.
            xDoc.Save(m_OutFolder & "\" & m_BOOKID & "\" & m_BOOKID & "@INDEX.xml")
            CreateTextFile(m_OutFolder & "\" & m_BOOKID & "\skipindex", iRtn)
            ToolStripStatusLabel1.Text = "整備ﾏﾆｭｱﾙXML及び画像ﾌｧｲﾙ設定中"
            Refresh() '--- 02REF
            ' The XML, JPG and GIF files go to the HTML subfolder. A nonzero result exits, and the
            ' Finally block still logs.
            iRtn = ManualFileCopy(m_InFolder, m_OutFolder & "\" & m_BOOKID)
            If iRtn <> 0 Then
                Exit Sub
            End If
            ' Adds a success line when nothing was reported, so the log always contains at least
            ' one message.
            If Errs.Length = 0 Then
                'ｴﾗｰ情報がなかったとき
                AddMessage(Errs, "0", MsgBoxStyle.Information, "ｴﾗｰはありませんでした。処理を終了します。")
            End If

            SetEErrs()

        Catch ex As Exception
            ' Exit Sub here still runs the Finally block, so the log is written even after an
            ' unexpected exception.
            MessageBox.Show("整備ﾏﾆｭｱﾙﾌﾞｯｸ作成処理で問題が発生しました。" & ex.Message, "ｴﾗｰ",
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        Finally
            ' This block runs after every exit from the Try block, including the early Exit Sub
            ' calls, so the form is always unlocked.
            Me.Cursor = Windows.Forms.Cursors.Default

            txtInFolder.Enabled = True
            txtOutFolder.Enabled = True
            txtPDFFolder.Enabled = True
            btnCreateMMBook.Enabled = True
            btnEnd.Enabled = True
            btnGetInFolder.Enabled = True
            btnGetOutFolder.Enabled = True
            btnGetPDFFolder.Enabled = True

            ' wStr, which held the folder-name parts, is now passed to ArrangeMessage. Whatever
            ' wStr holds after this call is what gets written below.
            iRtn = basJalvotec.ArrangeMessage(Errs, FErrs, EErrs, wStr)

            ' The log is replaced on every run and written in Shift_JIS to the input folder.
            If File.Exists(m_InFolder & "\Err.txt") Then
                File.Delete(m_InFolder & "\Err.txt")
            End If
            Dim wW As New StreamWriter(m_InFolder & "\Err.txt", False, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim wCnt As Long
            For wCnt = 0 To UBound(wStr)
                wW.WriteLine(wStr(wCnt))
            Next wCnt
            wW.Close()
            wW.Dispose()
            wW = Nothing

            ToolStripStatusLabel1.Text = ""
            Refresh() '--- 02REF
            MessageBox.Show("整備ﾏﾆｭｱﾙﾌﾞｯｸ作成処理終了しました。", "処理終了",
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Loads one source file and adds its headings to xDoc. The result of GetHeadNode is not
    ''' returned, so any successful load gives 0. wMSG is ByVal, so the load error text reaches only
    ''' the message logged here.
    ''' </summary>
    Private Function CreateMMManualBook(XMLFile As String, wBookID As String, wMSG As String) As Integer
        Dim xNode As XmlNode
        Dim xNodeL As XmlNodeList
        Dim iRtn As Integer
        iRtn = LoadDocument(XMLFile, wDoc, wMSG)
        If iRtn <> 0 Then
            AddMessage(Errs, "0", MsgBoxStyle.Critical, System.IO.Path.GetFileName(XMLFile) & "のﾛｰﾄﾞに失敗しました。内容：" & wMSG)
            Return iRtn
        End If

        ' Only direct children of the root named "story" that have children are read. Other
        ' elements are skipped.
        xNodeL = wDoc.DocumentElement.ChildNodes
        For Each xNode In xNodeL
            If xNode.Name = "story" Then
                If xNode.HasChildNodes Then
                    iRtn = GetHeadNode(xNode, System.IO.Path.GetFileName(XMLFile))
                End If
            End If
        Next
        wDoc = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Errors from CreateObject or DeleteFolder do not stop execution. Err.Number, which is 0 when
    ''' every step succeeded, becomes the result, and it is cleared before returning.
    ''' </summary>
    Function DeleteFolder(Folder As String, force As Boolean) As Integer
        'Removes a folder as well as it's entire content
        'Parameters: Folder - Folder to delete
        '           force - If you want to disregard the file's
        '               read only attrib, set this to true
        '
        'RETURN: an error code
        On Error Resume Next
        '-----------------------------------------------------
        Dim fileObject
        fileObject = CreateObject("Scripting.FileSystemObject")
        '---- Remove the read only attribute, then delette
        If force = True Then
            fileObject.DeleteFolder(Folder, force)
        Else
            fileObject.DeleteFolder(Folder, False)
        End If
        DeleteFolder = Err.Number
        Err.Clear()
        fileObject = Nothing
        '-----------------------------------------------------
    End Function

    ''' <summary>
    ''' Any error jumps to L0, which returns Err.Number and clears it. A missing parent folder gives
    ''' a nonzero result.
    ''' </summary>
    Function CreateFolder(Folder As String) As Integer
        'Creates a new folder
        'Parameters: Folder - place to create the new folder
        'Returns: An error code if any
        On Error GoTo L0
        '-----------------------------------------------------
        CreateFolder = 0
        '-----------------------------------------------------
        Dim foldObj
        foldObj = CreateObject("Scripting.FileSystemObject")
        '---- create it
        foldObj.CreateFolder(Folder)
        foldObj = Nothing
        Exit Function
        '-----------------------------------------------------
L0:
        If Err.Number <> 0 Then
            CreateFolder = Err.Number
            Err.Clear()
        End If
        '-----------------------------------------------------
    End Function
    ''' <summary>
    ''' ByRef replaces the caller's document. The Book root gets the same title in ja, en and zh and
    ''' carries no id attribute, so AddHeadNode's id search can only ever match Chapter elements.
    ''' </summary>
    Private Function CreateIndexDoc(ByRef wDoc As XmlDocument, BookTitle As String) As Integer

        Try
            wDoc = New XmlDocument()

            '  <book>ｴﾚﾒﾝﾄの作成
            Dim book_element As XmlNode = wDoc.CreateElement("Book")
            Dim a2 As XmlAttribute = wDoc.CreateAttribute("ja_title")
            a2.Value = BookTitle
            book_element.Attributes.SetNamedItem(a2)
            a2 = wDoc.CreateAttribute("en_title")
            a2.Value = BookTitle
            book_element.Attributes.SetNamedItem(a2)
            a2 = wDoc.CreateAttribute("zh_title")
            a2.Value = BookTitle
            book_element.Attributes.SetNamedItem(a2)

            wDoc.AppendChild(book_element)

            ' 処理命令の作成
            Dim pi As XmlProcessingInstruction = wDoc.CreateProcessingInstruction("xml", "version =""1.0""" & Space(1) & "encoding=""utf-8""")

            ' 処理命令をBookノードの前に追加
            wDoc.InsertBefore(pi, wDoc.ChildNodes.Item(0))

            CreateIndexDoc = 0

        Catch ex As Exception
            ' Returns -1 after logging, and the click handler then stops the run.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CreateInstanceIndex:" & ex.Message & " 処理を終了します。")
            CreateIndexDoc = -1
        End Try

    End Function


    ''' <summary>
    ''' A new document is assigned even when loading fails. On failure the result is -1 and msg
    ''' holds the exception text; on success msg is left unchanged.
    ''' </summary>
    Private Function LoadDocument(FileName As String, ByRef xDoc As XmlDocument, ByRef msg As String) As Integer

        xDoc = New XmlDocument()
        LoadDocument = 0
        Try
            xDoc.Load(FileName)
            LoadDocument = 0
        Catch ex As Exception
            msg = ex.Message
            LoadDocument = -1
        End Try

    End Function
    ''' <summary>
    ''' Returns -1 unless at least one head2 or head3 was added successfully, because head1 never
    ''' sets bFound. A story containing only head1 elements therefore returns -1. A head with no id
    ''' attribute keeps whatever id its slot already held.
    ''' </summary>
    Private Function GetHeadNode(Node As XmlNode, XMLFile As String) As Integer
        ''' <summary>
        ''' 呼び出し元で子供ノードの存在してるノードだけが渡されるので、ここでは子供をチェックしない
        ''' </summary>
        ''' <remarks></remarks>

        Dim wAttr As XmlAttribute
        Dim wChild As XmlNode
        Dim iRtn As Integer
        Dim wChildren As XmlNodeList
        Dim bFound As Boolean = False
        Dim i As Integer
        Dim iLevel As Integer
        GetHeadNode = 0
        wChildren = Node.ChildNodes
        For Each wChild In wChildren
            Select Case wChild.Name
                ' A new head1 starts the tree fresh for deeper levels. Clearing the slots for
                ' levels 2–5 prevents a later head3 from matching a stale head2 id.
                Case "head1"
                    iLevel = 1
                    m_Heads(1) = wChild.InnerText
                    For Each wAttr In wChild.Attributes
                        If wAttr.Name = "id" Then
                            m_HeadsID(1) = wAttr.InnerText
                        End If
                    Next
                    ' Every level starts its search at the index root, so AddHeadNode's recursion
                    ' has to find the parent anywhere in the tree.
                    iRtn = AddHeadNode(iLevel, xDoc.DocumentElement, XMLFile)
                    For i = iLevel + 1 To UBound(m_Heads)
                        m_Heads(i) = ""
                        m_HeadsID(i) = ""
                    Next
                ' The parent is found through m_HeadsID(1). Because the heads carry over between
                ' files, a story that starts with head2 attaches under the last head1 read, even
                ' one from an earlier file.
                Case "head2"
                    iLevel = 2
                    m_Heads(2) = wChild.InnerText
                    For Each wAttr In wChild.Attributes
                        If wAttr.Name = "id" Then
                            m_HeadsID(2) = wAttr.InnerText
                        End If
                    Next
                    iRtn = AddHeadNode(iLevel, xDoc.DocumentElement, XMLFile)
                    If iRtn = 0 Then bFound = True
                    For i = iLevel + 1 To UBound(m_Heads)
                        m_Heads(i) = ""
                        m_HeadsID(i) = ""
                    Next
                Case "head3"
                    iLevel = 3
                    m_Heads(3) = wChild.InnerText
                    For Each wAttr In wChild.Attributes
                        If wAttr.Name = "id" Then
                            m_HeadsID(3) = wAttr.InnerText
                        End If
                    Next
                    iRtn = AddHeadNode(iLevel, xDoc.DocumentElement, XMLFile)
                    If iRtn = 0 Then bFound = True '--- 見つけたときやっとフラグが立つ
                    For i = iLevel + 1 To UBound(m_Heads)
                        m_Heads(i) = ""
                        m_HeadsID(i) = ""
                    Next
            End Select

        Next
        If bFound = False Then GetHeadNode = -1

    End Function

    ''' <summary>
    ''' For level 1, a Chapter with titles and an id is appended directly to Node in both branches.
    ''' For deeper levels, the search recurses into each child first, then tests that child itself.
    ''' Recursive results are not passed back. Any exception gives -1.
    ''' </summary>
    Private Function AddHeadNode(intNodeLevel As Integer, Node As XmlNode, XMLFile As String) As Integer
        Dim wNode2 As XmlNode
        Dim iReturn As Integer
        Dim wChildren2 As XmlNodeList
        Dim wAttrs As XmlNamedNodeMap
        Dim wAttr As XmlAttribute, a2 As XmlAttribute
        Dim instance_chapter As XmlNode
        Try

            If Node.HasChildNodes Then
                If intNodeLevel = 1 Then
                    instance_chapter = xDoc.CreateElement("Chapter")
                    a2 = xDoc.CreateAttribute("ja_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("en_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("zh_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("id")
                    a2.Value = m_HeadsID(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)

                    Node.AppendChild(instance_chapter)
                Else
                    ' For example: head1 "A" is added under Book. head2 "A1" scans Book's
                    ' children, finds Chapter id "A", and appends Chapter "A1". head3 "A1a" then
                    ' reaches Chapter "A1" through recursion into Chapter "A".
                    wChildren2 = Node.ChildNodes
                    For Each wNode2 In wChildren2
                        ' Each child is searched before a chapter is appended to it, so the chapter
                        ' just appended is never matched again, even when its id equals the parent id.
                        If wNode2.HasChildNodes Then
                            iReturn = AddHeadNode(intNodeLevel, wNode2, XMLFile)
                        End If
                        ' Every Chapter whose id equals the parent id gets its own copy, so
                        ' duplicate ids in the index produce duplicate children.
                        If wNode2.Name = "Chapter" Or wNode2.Name = "Book" Then
                            wAttrs = wNode2.Attributes
                            For Each wAttr In wAttrs
                                If wAttr.Name = "id" Then
                                    If wAttr.InnerText = m_HeadsID(intNodeLevel - 1) Then  '--- 親見出しのid と同じ
                                        '---- <Chapter>ｴﾚﾒﾝﾄの作成
                                        instance_chapter = xDoc.CreateElement("Chapter")
                                        a2 = xDoc.CreateAttribute("ja_title")
                                        a2.Value = m_Heads(intNodeLevel)
                                        instance_chapter.Attributes.SetNamedItem(a2)
                                        a2 = xDoc.CreateAttribute("en_title")
                                        a2.Value = m_Heads(intNodeLevel)
                                        instance_chapter.Attributes.SetNamedItem(a2)
                                        a2 = xDoc.CreateAttribute("zh_title")
                                        a2.Value = m_Heads(intNodeLevel)
                                        instance_chapter.Attributes.SetNamedItem(a2)
                                        ' Only chapters at level 2 and deeper carry the source
                                        ' file name. Level-1 chapters carry neither id_p nor a PDF
                                        ' copy.
                                        a2 = xDoc.CreateAttribute("id_p")   'Pageをファイル名で管理している場合
                                        a2.Value = XMLFile
                                        instance_chapter.Attributes.SetNamedItem(a2)


                                        ' The page id is the source file name without its
                                        ' extension. The PDF is copied once for each matching
                                        ' parent, overwriting the same target each time.
                                        iReturn = CopyPrintPDF(Path.GetFileNameWithoutExtension(XMLFile))
                                        If iReturn <> 0 Then AddMessage(Errs, "0", MsgBoxStyle.Critical, "印刷用PDFﾌｧｲﾙのｺﾋﾟｰに失敗しました。ﾌｧｲﾙ名：" & XMLFile)
                                        a2 = xDoc.CreateAttribute("id")
                                        a2.Value = m_HeadsID(intNodeLevel)
                                        instance_chapter.Attributes.SetNamedItem(a2)
                                        wNode2.AppendChild(instance_chapter)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Else
                ' At levels 2 and deeper, a childless Node has no parent to match, so nothing is
                ' added.
                If intNodeLevel = 1 Then
                    instance_chapter = xDoc.CreateElement("Chapter")
                    a2 = xDoc.CreateAttribute("ja_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("en_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("zh_title")
                    a2.Value = m_Heads(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)
                    a2 = xDoc.CreateAttribute("id")
                    a2.Value = m_HeadsID(intNodeLevel)
                    instance_chapter.Attributes.SetNamedItem(a2)

                    Node.AppendChild(instance_chapter)
                End If
            End If
            AddHeadNode = 0
        Catch ex As Exception
            AddHeadNode = -1
        End Try

    End Function

    ''' <summary>
    ''' Uses the first PDF, in Directory.GetFiles order, whose first character matches the page id's
    ''' first character after uppercasing. For example, page "b0102" with "A.pdf" and "B_print.pdf"
    ''' copies B_print.pdf to PDF\b0102.pdf. With no match the result is 0 and nothing is copied.
    ''' Errors jump to L0 and return Err.Number.
    ''' </summary>
    Private Function CopyPrintPDF(wPageID As String) As Integer
        On Error GoTo L0
        CopyPrintPDF = 0
        Dim wPDFName As String = ""
        ' m_MMPDFFiles was listed from the text box, and m_PDFFolder holds the same validated
        ' path, so the names join correctly.
        For i = 0 To m_MMPDFFiles.Length - 1
            '--- PDFﾌｧｲﾙ名とページIDの頭文字が一致するものを探す(大文字で検索)
            If StrConv(Mid(wPageID, 1, 1), VbStrConv.Uppercase) = StrConv(Mid(Path.GetFileName(m_MMPDFFiles(i)), 1, 1), VbStrConv.Uppercase) Then
                wPDFName = Path.GetFileName(m_MMPDFFiles(i))
                Exit For
            End If
        Next
        If Len(Trim(wPDFName)) > 0 Then
            '-- PDFﾌｧｲﾙが見つかった場合、コピー
            Dim wObj
            wObj = CreateObject("Scripting.FileSystemObject")
            wObj.copyfile(m_PDFFolder & "\" & wPDFName, m_OutFolder & "\" & m_BOOKID & "\PDF\" & wPageID & ".pdf")
        Else
            Exit Function
        End If
        Exit Function
        '-----------------------------------------------------
L0:
        If Err.Number <> 0 Then
            CopyPrintPDF = Err.Number
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns -1 without logging if either folder is missing. Otherwise it copies the top-level
    ''' XML, JPG and GIF files into outFolder\HTML, overwriting existing files. The HTML subfolder
    ''' must already exist, which the click handler ensures.
    ''' </summary>
    Private Function ManualFileCopy(inFolder As String, outFolder As String) As Integer

        Try
            If Not Directory.Exists(inFolder) Then
                Return -1
            End If
            If Not Directory.Exists(outFolder) Then
                Return -1
            End If
            Dim wAryFiles() As String
            Dim wFile As String
            Dim wFilename As String

            wAryFiles = Directory.GetFiles(inFolder, "*.xml")
            For Each wFile In wAryFiles
                wFilename = System.IO.Path.GetFileName(wFile)
                File.Copy(wFile, outFolder & "\HTML\" & wFilename, True)
            Next

            wAryFiles = Directory.GetFiles(inFolder, "*.jpg")
            For Each wFile In wAryFiles
                wFilename = System.IO.Path.GetFileName(wFile)
                File.Copy(wFile, outFolder & "\HTML\" & wFilename, True)
            Next
            wAryFiles = Directory.GetFiles(inFolder, "*.gif")
            For Each wFile In wAryFiles
                wFilename = System.IO.Path.GetFileName(wFile)
                File.Copy(wFile, outFolder & "\HTML\" & wFilename, True)
            Next
            Return (0)

        Catch ex As Exception

            ' Files copied before the failure stay in place. The click handler stops on the -1.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙXML及び画像ﾌｧｲﾙ設定中に問題が発生しました。確認してください。" & ex.Message)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' This button is disabled while a build runs, so the form cannot close in the middle of the
    ''' work.
    ''' </summary>
    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click

        Me.Close()

    End Sub

End Class
