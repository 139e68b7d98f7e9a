' Converts folders of parts-list CSV files into tab-separated source text for aftama. For each
' book folder it loads the parts-list, chapter, unit-reference and derived-book CSVs into shared
' module arrays, then writes per-page PL files, link lists, an INDEX, a reference list and derived
' tables into PL and TOC subfolders of the output folder. The form's buttons collect the folders,
' and btnConvKF runs CreateAftamaSrcBook and then saves the settings. CreateAftamaSrcBook calls
' the steps in a fixed order: load, setTitleRef, illustration listing, setIndexRecs, setPLRecs,
' setReferenceRecs, then file writing. The generators share data only through the m_* arrays and
' counters, so each must run after the loaders it reads, and every book's messages gather in Errs
' before going to Err.txt.
Imports System.IO
Imports System.Text

Public Class frmJalvotec
    ''' <summary>
    ''' Header block of eleven log lines, filled by SetFErrs for each book and combined with Errs
    ''' and EErrs by ArrangeMessage.
    ''' </summary>
    Private FErrs(10) As String
    ''' <summary>
    ''' Footer block of four log lines, filled by SetEErrs just before a book's messages are written
    ''' out.
    ''' </summary>
    Private EErrs(3) As String
    Private m_ErrLog As String
    Private ErrRecs As String()
    ''' <summary>
    ''' Illustration folder listing, refreshed once per book in CreateAftamaSrcBook; setIllust scans
    ''' it, so it must be filled before setPLRecs or setReferenceRecs runs.
    ''' </summary>
    Private wIllustFiles() As String
    ''' <summary>
    ''' True when the parts-list folder text ends in "*", so that every direct subfolder is
    ''' processed as a book; it picks the Err.txt path, although both branches resolve to the same
    ''' output folder.
    ''' </summary>
    Private AllFolder As Boolean
    ''' <summary>
    ''' PDF folder listing that setIllust uses as a fallback; Nothing when no PDF folder is
    ''' configured.
    ''' </summary>
    Private wPDFFiles As String()
    ''' <summary>
    ''' Rows read from the disassembly-manual Excel sheets by ADDOHXLSDB: slot 0 is the book ID and
    ''' slots 1 to 3 hold columns A to C, and GetOHPDFFile matches slot 3 against part numbers.
    ''' </summary>
    Public m_OHXLS() As m_OHXLS_dat
    ''' <summary>
    ''' Number of filled m_OHXLS rows; reset at the start of setPLRecs and grown across every
    ''' matching workbook.
    ''' </summary>
    Public m_OHXLS_cnt As Long
    Public Structure m_OHXLS_dat
        Public strItem() As String
        ''' <summary>
        ''' Allocates 23 slots (indexes 0 to 22), all set to empty strings, so reads of unused slots
        ''' never meet Nothing; ADDOHXLSDB fills only the first four.
        ''' </summary>
        Public Sub Initialize()
            Dim i As Long
            ReDim strItem(22)
            For i = 0 To 22
                strItem(i) = ""
            Next i
        End Sub
    End Structure
    ''' <summary>
    ''' Returns the second comma-separated column of the first unit-book-list line whose first
    ''' column equals BookID, or an empty string when no line matches. The list is fetched through
    ''' GetFileRecs2 on every call; setIndexRecs uses the result for short model codes.
    ''' </summary>
    Private Function GetUnitBookName(ByVal BookID As String) As String
        Dim wRecList As RecList
        Dim Rec() As String
        Dim i As Integer
        Dim UnitList As String

        UnitList = ""

        wRecList = GetFileRecs2(m_UnitBookList)
        For i = 0 To wRecList.Length - 1
            Rec = Split(wRecList.Recs(i), ",")
            ' A line with no comma splits into one element; growing it to two keeps Rec(1)
            ' addressable, so such a line, if it matches, gives no name instead of an index error.
            If UBound(Rec) = 0 Then ReDim Preserve Rec(1)

            If Rec(0) = BookID Then
                UnitList = Rec(1)
                Exit For
            End If
        Next

        Return UnitList
    End Function

    ''' <summary>
    ''' Builds the log header for one book: a progress tag such as "(2/5)" for the second of five
    ''' books, a start banner with the current date and time, then the configured paths and options.
    ''' The ByRef arguments are only read.
    ''' </summary>
    Private Sub SetFErrs(ByRef iNum As Integer, ByRef iAll As Integer, ByRef w_PLFolder As String, ByRef w_SRC As String)
        FErrs(0) = "(" & iNum & "/" & iAll & ")"
        FErrs(1) = "-------< aftama用ソースデータ作成処理開始 >-------" & Today & Space(1) & TimeOfDay

        FErrs(2) = "部品表ファイル：" & w_PLFolder
        FErrs(3) = "イラストフォルダ：" & m_illustFolder
        FErrs(4) = "aftama用ソースフォルダ：" & w_SRC
        FErrs(5) = "UNITブック一覧ファイル：" & m_UnitBookList
        FErrs(6) = "分解要領書Excelﾌｧｲﾙ用ﾌｫﾙﾀﾞ：" & m_OHXLSFolder
        FErrs(7) = "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙ：" & m_MappingFile
        FErrs(8) = "ｲﾗｽﾄﾌｫﾙﾀﾞに存在しない場合PDFﾌｫﾙﾀﾞを探す：" & m_CHKPDF
        FErrs(9) = "PDFファイルフォルダ：" & m_PDFFolder

        FErrs(10) = "-------------------------------------------------------------"
    End Sub
    ''' <summary>
    ''' Builds the closing banner with the time the book finished, followed by two blank separator
    ''' lines.
    ''' </summary>
    Private Sub SetEErrs()
        EErrs(0) = "-------------------------------------------------------------"
        EErrs(1) = "-------< aftama用ソースデータ作成処理終了 >-------" & Today & Space(1) & TimeOfDay
        EErrs(2) = " "
        EErrs(3) = " "
    End Sub

    ''' <summary>
    ''' Lets the user pick the parts-list folder, seeding the dialog with the current text. A
    ''' trailing "*" is cut off before seeding because it marks all-subfolders mode and is not part
    ''' of a real path; picking a folder in the dialog replaces the text without the "*".
    ''' </summary>
    Private Sub btnSetPLFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetPLFolder.Click
        Dim d As DirectoryInfo

        Try
            If txtPLFolder.Text.Trim.Length > 0 Then
                If Strings.Right(txtPLFolder.Text, 1) = "*" Then
                    d = New DirectoryInfo(Strings.Left(txtPLFolder.Text, txtPLFolder.Text.Length - 1))
                Else
                    d = New DirectoryInfo(txtPLFolder.Text)
                End If
            Else
                d = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "部品表関連ﾌｧｲﾙﾌｫﾙﾀﾞの設定"
                If Not (d Is Nothing) Then .SelectedPath = d.FullName
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    txtPLFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            ' Any exception, for example an invalid path in the text box reaching DirectoryInfo,
            ' is shown and the text stays unchanged.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the aftama output folder, with no wildcard handling: the text is taken as a
    ''' plain path.
    ''' </summary>
    Private Sub btnSetSRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSRC.Click
        Dim d As DirectoryInfo

        Try
            If txtSRC.Text.Trim.Length > 0 Then
                d = New DirectoryInfo(txtSRC.Text)
            Else
                d = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞの設定"
                If Not (d Is Nothing) Then .SelectedPath = d.FullName
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    txtSRC.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the folder of disassembly-manual Excel files scanned by setPLRecs; an empty
    ''' text makes setPLRecs skip the Excel lookup.
    ''' </summary>
    Private Sub btnSetOHXLSFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOHXLSFolder.Click
        Dim d As DirectoryInfo

        Try
            If (txtOHXLSFolder.Text.Trim.Length > 0) Then
                d = New DirectoryInfo(txtOHXLSFolder.Text)
            Else
                d = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "分解要領書Excelﾌｧｲﾙ用ﾌｫﾙﾀﾞの設定"
                If Not (d Is Nothing) Then .SelectedPath = d.FullName
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    txtOHXLSFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Picks the unit book list CSV. The dialog opens in the directory of the current file when one
    ''' is set, and RestoreDirectory puts the process's current directory back after the dialog
    ''' closes.
    ''' </summary>
    Private Sub btnSetUnitBookList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetUnitBookList.Click
        Dim fi As FileInfo

        Try
            If (txtUnitBookList.Text.Trim.Length > 0) Then
                fi = New FileInfo(txtUnitBookList.Text)
            Else
                fi = Nothing
            End If

            With OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True

                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If Not (fi Is Nothing) Then
                    .InitialDirectory = fi.DirectoryName
                End If
                ' Clearing FileName keeps only the directory as the starting point, so the old
                ' file is not preselected.
                .FileName = ""
                .Title = "UNITﾌﾞｯｸ一覧ﾌｧｲﾙの設定"
                .Filter = "カンマ区切り(*.CSV)|*.csv|すべてのﾌｧｲﾙ (*.*)|*.*"
                .FilterIndex = 1

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    txtUnitBookList.Text = .FileName
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Loads the ini settings and copies them into the text boxes and the shared m_* fields. The
    ''' illustration folder, mapping file, PDF check flag and PDF folder come only from the ini and
    ''' have no control on this form.
    ''' </summary>
    Private Sub frmJalvotec_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim w_PLFolder() As String
        Dim i As Integer

        clsAftamaini.LoadINIFile()

        txtPLFolder.Text = clsAftamaini.PLFOLDER
        txtSRC.Text = clsAftamaini.AFTAMASRC
        txtOHXLSFolder.Text = clsAftamaini.OHXLSFOLDER
        txtUnitBookList.Text = clsAftamaini.UNITBOOKLIST
        m_PLFolder = txtPLFolder.Text
        m_SRC = txtSRC.Text
        m_OHXLSFolder = txtOHXLSFolder.Text
        m_illustFolder = clsAftamaini.ILLUSTFOLDER
        m_MappingFile = clsAftamaini.MAPPINGFILE
        m_UnitBookList = clsAftamaini.UNITBOOKLIST
        m_CHKPDF = clsAftamaini.CHKPDF
        m_PDFFolder = clsAftamaini.PDFFOLDER2

        ' PLFOLDER may hold several paths separated by ";"; each becomes one m_PDFFolders entry,
        ' so "A;B" yields Length 2 with folder names A and B.
        w_PLFolder = Split(clsAftamaini.PLFOLDER, ";")

        With m_PDFFolders
            .Length = 0
            For i = 0 To UBound(w_PLFolder)
                ' Growing the array by one before the assignment keeps Folders indexed 0 to
                ' Length-1.
                ReDim Preserve .Folders(.Length)
                .Folders(.Length).FolderName = w_PLFolder(i)
                .Length = .Length + 1
            Next
        End With

        ToolStripStatusLabel1.Text = ""
        Me.Refresh()
    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Requires both the parts-list folder and the output folder. It then runs the conversion and
    ''' afterwards writes the four edited paths back to the ini, so the next Load restores them; the
    ''' ini is updated whatever messages the conversion logged.
    ''' </summary>
    Private Sub btnConvKF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvKF.Click
        If Len(Trim(txtPLFolder.Text)) = 0 Then
            MessageBox.Show("部品表関連ﾌｧｲﾙﾌｫﾙﾀﾞが設定されていません。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPLFolder.Focus()
            Exit Sub
        End If

        If Len(Trim(txtSRC.Text)) = 0 Then
            MessageBox.Show("aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞが未入力です。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtSRC.Focus()
            Exit Sub
        End If

        Call CreateAftamaSrcBook()

        clsAftamaini.PLFOLDER = txtPLFolder.Text
        clsAftamaini.AFTAMASRC = txtSRC.Text
        clsAftamaini.OHXLSFOLDER = txtOHXLSFolder.Text
        clsAftamaini.UNITBOOKLIST = txtUnitBookList.Text
        clsAftamaini.UpdateINIFile()

        ToolStripStatusLabel1.Text = ""
        Me.Refresh()

        MessageBox.Show("処理が終了しました", "処理終了", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub


    ''' <summary>
    ''' Runs the whole conversion. It resolves the list of book folders and loads the mapping CSV
    ''' once. Then, for each book, it resets all counters, prepares the PL and TOC folders, loads
    ''' that book's CSVs and writes its outputs. A fatal condition sets isErr and jumps to lblEnd;
    ''' leaving the Try this way still runs Finally, which writes the pending messages, and any
    ''' books not yet processed are abandoned.
    ''' </summary>
    Private Sub CreateAftamaSrcBook()
        Dim iJobID As Integer
        Dim StartFolder As String
        Dim DestFolder As String
        Dim SubFolders() As String
        Dim sBooks() As String
        Dim sBookData() As String
        Dim ErrFileName As String
        Dim isErr As Boolean
        Dim iSubFiles As Integer
        Dim sFiles() As String
        Dim sFile As String
        Dim IsPLcsv As Boolean
        Dim idata As Long
        Dim sw As StreamWriter
        Dim ErrRecFileName As String
        Dim wErrRec() As String
        Dim sFolders() As String
        Dim iRet As Integer
        Dim iVal As Integer

        Try
            Dim idx As Integer
            ' Six book-level values filled by GetBookData: the model, the chapter number type, the
            ' chapter title and three more strings used as labels.
            ReDim sBookData(5)
            Me.Cursor = Cursors.WaitCursor
            Me.ToolStripStatusLabel1.Text = "ﾌｧｲﾙ取得中"
            Me.Refresh()

            isErr = False

            m_PLFolder = txtPLFolder.Text
            m_SRC = txtSRC.Text
            ' The text boxes are read again here so that edits made after Load take effect without
            ' a restart.
            m_UnitBookList = txtUnitBookList.Text

            m_PLcsv_cnt = 0

            ' A path whose last segment is "*", such as C:\Data\*, makes every direct subfolder of
            ' C:\Data a book; otherwise the path names one book folder and its parent becomes
            ' StartFolder.
            If Path.GetFileName(m_PLFolder) = "*" Then
                AllFolder = True
                StartFolder = Path.GetDirectoryName(m_PLFolder)
                sFolders = Directory.GetDirectories(StartFolder, "*", SearchOption.TopDirectoryOnly)
                idx = 0
                For Each folder In sFolders
                    idx = idx + 1
                    ReDim Preserve sBooks(idx - 1)
                    sBooks(idx - 1) = Path.GetFileName(folder)
                Next
                DestFolder = m_SRC
            Else
                AllFolder = False
                ReDim sBooks(0)
                sBooks(0) = Path.GetFileName(m_PLFolder)
                StartFolder = Path.GetDirectoryName(m_PLFolder)
                DestFolder = m_SRC
            End If

            If AllFolder Then
                ' Err.txt is cleared once per run, before any book is handled, so the log holds
                ' only this run's books; File.Delete does nothing when the file is absent.
                File.Delete(DestFolder & "\" & "Err.txt")
            Else
                File.Delete(m_SRC & "\" & "Err.txt")
            End If

            ' The page-to-illustration mapping is shared by all books, so it is loaded once. A
            ' missing or unreadable file stops the run before any book folder is touched, while an
            ' empty one only logs a notice.
            If File.Exists(m_MappingFile) Then
                iRet = getMappingCSVData(m_MappingFile)
                If iRet <> 0 Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙの読み込み時にエラーが発生しました。処理を中止します。")
                    isErr = True
                    GoTo lblEnd
                End If
                If (m_MappingCSV_cnt = 0) Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Information, "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙにﾚｺｰﾄﾞがありませんでした。")
                End If
            Else
                Call AddMessage(Errs, "0", MsgBoxStyle.Information, "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙがありませんでした。")
                isErr = True
                GoTo lblEnd
            End If

            ' Books are processed in the order Directory.GetDirectories returned them.
            For iJobID = 0 To sBooks.Length - 1
                Me.ToolStripStatusLabel1.Text = "(" & iJobID + 1 & "/" & sBooks.Length & ") ﾌﾞｯｸ：" & sBooks(iJobID) & " ： ﾃﾞｰﾀ処理初期設定"
                Me.Refresh()

                Call AddMessage(Errs, "0", MsgBoxStyle.Information, "部品表関連ﾌｧｲﾙﾌｫﾙﾀﾞ:" & sBooks(iJobID))

                Me.ToolStripStatusLabel1.Text = "ｴﾗｰﾘｽﾄ初期化"
                Me.Refresh()

                ' Errs is emptied for each book so that each Err.txt entry holds only that book's
                ' messages.
                Errs.Length = 0
                ReDim Errs.msg_Dat(Errs.Length)

                ' The header records this book's source folder and output folder.
                Call SetFErrs(iJobID + 1, sBooks.Length, StartFolder & "\" & sBooks(iJobID), DestFolder & "\" & sBooks(iJobID))

                ' Every input and output counter is zeroed because the loaders and generators
                ' append to shared arrays; without this the previous book's rows would carry into
                ' this one.
                m_Index_cnt = 0
                m_OutPL_cnt = 0
                m_OutLink_cnt = 0
                m_OutRef_cnt = 0

                m_PLcsv_cnt = 0
                m_UnitCSV_cnt = 0
                m_ChapterFCSV_cnt = 0

                '部品表及びaftama書庫関連ﾌｫﾙﾀﾞ作成
                If Not Directory.Exists(DestFolder & "\" & sBooks(iJobID)) Then
                    Call CreateFolder(DestFolder & "\" & sBooks(iJobID))
                End If

                'PLレコードの出力フォルダ作成
                If Not Directory.Exists(DestFolder & "\" & sBooks(iJobID) & "\" & "PL") Then
                    Call CreateFolder(DestFolder & "\" & sBooks(iJobID) & "\" & "PL")
                End If

                If Not Directory.Exists(DestFolder & "\" & sBooks(iJobID) & "\" & "TOC") Then
                    Call CreateFolder(DestFolder & "\" & sBooks(iJobID) & "\" & "TOC")
                End If
                '部品表及びaftama書庫関連ﾌｧｲﾙ　ﾌｫﾙﾀﾞ　End

                '初期化
                sFiles = Directory.GetFiles(DestFolder & "\" & sBooks(iJobID) & "\" & "PL")

                ' Old files in PL and TOC are removed so that pages or derived tables no longer in
                ' the source do not survive from an earlier run.
                For Each sFile In sFiles
                    File.Delete(sFile)
                Next

                sFiles = Directory.GetFiles(DestFolder & "\" & sBooks(iJobID) & "\" & "TOC")

                For Each sFile In sFiles
                    File.Delete(sFile)
                Next

                ' Only top-level CSV files count; a book folder without any stops the whole run.
                SubFolders = Directory.GetFiles(StartFolder & "\" & sBooks(iJobID), "*.csv", SearchOption.TopDirectoryOnly)
                If SubFolders.Length = 0 Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "指定した部品関連ﾌｫﾙﾀﾞにはﾌｧｲﾙがありませんでした。処理を中止します。")
                    isErr = True
                    GoTo lblEnd
                End If

                ' A missing Chapter.csv is not fatal: the chapter count stays zero, so
                ' setIndexRecs falls back to setSection. A missing RefertoUnit.csv likewise leaves
                ' the unit count at zero, so no unit flags or reference list are produced.
                If Not File.Exists(StartFolder & "\" & sBooks(iJobID) & "\Chapter.csv") Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Information, "章節定義ﾌｧｲﾙがありませんでした。")
                    m_ChapterFCSV_cnt = 0
                End If
                If Not File.Exists(StartFolder & "\" & sBooks(iJobID) & "\RefertoUnit.csv") Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Information, "ﾕﾆｯﾄﾊﾟｰﾂﾌﾞｯｸ参照部品ﾘｽﾄﾌｧｲﾙがありませんでした。")
                    m_UnitCSV_cnt = 0
                End If
                IsPLcsv = False
                For iSubFiles = 0 To SubFolders.Length - 1
                    ' File names are compared in lower case, so RefertoUnit.csv and Chapter.csv
                    ' are recognised in any casing. Every other CSV is read as a parts list and
                    ' appended to m_PLcsv, so several parts-list files in one folder are merged in
                    ' the order GetFiles returns them.
                    Select Case StrConv(Path.GetFileName(SubFolders(iSubFiles)), VbStrConv.Lowercase)
                        Case StrConv("RefertoUnit.csv", VbStrConv.Lowercase)
                            iVal = getUnitCSVData(StartFolder & "\" & sBooks(iJobID) & "\" & "RefertoUnit.csv")
                            If (iVal <> 0) Then
                                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ﾕﾆｯﾄﾊﾟｰﾂﾌﾞｯｸ参照部品ﾘｽﾄｧｲﾙの読み込み時にエラーが発生しました。処理を中止します。")
                                isErr = True
                                GoTo lblEnd
                            End If
                            ' A unit or chapter file that exists but has no rows is fatal, unlike
                            ' a missing one.
                            If (m_UnitCSV_cnt = 0) Then
                                Call AddMessage(Errs, "0", MsgBoxStyle.Information, "ﾕﾆｯﾄﾊﾟｰﾂﾌﾞｯｸ参照部品ﾘｽﾄﾌｧｲﾙにﾚｺｰﾄﾞがありませんでした。処理を中止します。")
                                isErr = True
                                GoTo lblEnd
                            End If
                        Case StrConv("Chapter.csv", VbStrConv.Lowercase)
                            iVal = getChapterCSVData(StartFolder & "\" & sBooks(iJobID) & "\" & "Chapter.csv")
                            If (iVal <> 0) Then
                                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "章節定義ﾌｧｲﾙの読み込み時にエラーが発生しました。処理を中止します。")
                                isErr = True
                                GoTo lblEnd
                            End If
                            If (m_ChapterFCSV_cnt = 0) Then
                                Call AddMessage(Errs, "0", MsgBoxStyle.Information, "章節定義ﾌｧｲﾙにﾚｺｰﾄﾞがありませんでした。処理を中止します。")
                                isErr = True
                                GoTo lblEnd
                            End If
                        Case Else
                            IsPLcsv = True
                            iVal = getPLCSVData(SubFolders(iSubFiles))
                            If (iVal <> 0) Then
                                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "部品表ﾌｧｲﾙの読み込み時にエラーが発生しました。処理を中止します。")
                                isErr = True
                                GoTo lblEnd
                            End If
                    End Select
                Next iSubFiles
                ' IsPLcsv separates a folder with no parts-list file from one whose parts-list
                ' files held only header lines.
                If IsPLcsv Then
                    '部品表ﾌｧｲﾙレコードOK
                    If (m_PLcsv_cnt = 0) Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "部品表ﾌｧｲﾙにﾚｺｰﾄﾞがありませんでした。処理を中止します。")
                        isErr = True
                        GoTo lblEnd
                    End If
                Else
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "部品表ﾌｧｲﾙがありませんでした。処理を中止します。")
                    isErr = True
                    GoTo lblEnd
                End If

                ' Book-level values come from the first parts-list row, so they are read after all
                ' parts-list files are loaded and before the index and reference generators use
                ' them.
                Call GetBookData(sBookData)

                Me.ToolStripStatusLabel1.Text = "(" & iJobID + 1 & "/" & sBooks.Length & ") ﾌﾞｯｸ：" & sBooks(iJobID) & " ： 部品表ﾃﾞｰﾀﾍﾞｰｽ設定処理"
                Me.Refresh()

                ' Fills blank parts-list fields and marks unit-book parts before any output reads
                ' those columns.
                iRet = setTitleRef()

                'ｲﾗｽﾄﾌｧｲﾙの読み込み　Start-------------------------------------------------------------------------------------------------
                wIllustFiles = Directory.GetFiles(m_illustFolder, "*", SearchOption.TopDirectoryOnly)
                ' An empty illustration folder is only logged; setIllust then has only the mapping
                ' file and the PDF fallback to go on.
                If (wIllustFiles.Length = 0) Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｲﾗｽﾄﾌｧｲﾙが存在しないか、ﾚｺｰﾄﾞがありませんでした。")
                End If
                '
                If (m_CHKPDF = "Y") Then
                    ' wPDFFiles is refreshed only when CHKPDF is "Y", and setIllust reads it only
                    ' in that case.
                    If (m_PDFFolder <> "") Then
                        wPDFFiles = Directory.GetFiles(m_PDFFolder, "*", SearchOption.TopDirectoryOnly)
                        If (wPDFFiles.Length = 0) Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "PDFﾌｧｲﾙが存在しないか、ﾚｺｰﾄﾞがありませんでした。")
                        End If
                    Else
                        ' Nothing tells setIllust to skip the PDF fallback.
                        wPDFFiles = Nothing
                    End If
                End If
                'ｲﾗｽﾄﾌｧｲﾙの読み込み　End---------------------------------------------------------------------------------------------------

                '現在処理中のファイルを表示
                Me.ToolStripStatusLabel1.Text = "(" & iJobID + 1 & "/" & sBooks.Length & ") ﾌﾞｯｸ：" & sBooks(iJobID) & " ： aftamaｿｰｽﾌｧｲﾙ出力処理"
                Me.Refresh()
                ' Order matters: setIndexRecs fills m_Index_rec, setPLRecs writes its per-page
                ' files itself, and setReferenceRecs fills m_OutRef_Recs; the TOC files below are
                ' written from those buffers afterwards.
                Call setIndexRecs(sBookData, sBooks(iJobID))
                Call setPLRecs(sBookData, DestFolder & "\" & sBooks(iJobID) & "\PL")
                Call setReferenceRecs(sBookData)

                '目次ｲﾝﾃﾞｯｸｽｼｰﾄレコードの書き出し
                If m_Index_cnt > 0 Then
                    ' INDEX.TXT is written only when records exist, in UTF-8, the StreamWriter
                    ' default.
                    sw = New StreamWriter(DestFolder & "\" & sBooks(iJobID) & "\TOC\INDEX.TXT")
                    For idata = 0 To m_Index_cnt - 1
                        sw.WriteLine(m_Index_rec(idata))
                    Next
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If

                'リファレンスリストの書き出し
                If m_OutRef_cnt > 0 Then
                    ' Reference_1.TXT is written whenever the book has unit-reference rows, even
                    ' if none matched a part, because the header alone raises the count to 1.
                    sw = New StreamWriter(DestFolder & "\" & sBooks(iJobID) & "\TOC\Reference_1.TXT")
                    For idata = 0 To m_OutRef_cnt - 1
                        sw.WriteLine(m_OutRef_Recs(idata))
                    Next
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If

                '仕様違い目次出力
                If Directory.Exists(StartFolder & "\" & sBooks(iJobID) & "\DerivedBooks") Then
                    ' Each CSV in DerivedBooks becomes Derived_N.TXT, where N is the file's
                    ' position in the listing plus one. A file that fails or yields no rows is
                    ' skipped without renumbering, so N can have gaps.
                    Dim FilterdFiles() As String
                    Dim fileIndex As Integer
                    FilterdFiles = Directory.GetFiles(StartFolder & "\" & sBooks(iJobID) & "\DerivedBooks", "*.csv", SearchOption.TopDirectoryOnly)
                    For fileIndex = 0 To FilterdFiles.Length - 1
                        iRet = CreateReferenceBook(FilterdFiles(fileIndex))
                        If (iRet = 0) And (m_OutReferenceBook_cnt > 0) Then
                            sw = New StreamWriter(DestFolder & "\" & sBooks(iJobID) & "\TOC\Derived_" & CStr(fileIndex + 1) & ".TXT")
                            For idata = 0 To m_OutReferenceBook_cnt - 1
                                sw.WriteLine(m_OutReferenceBook_Recs(idata))
                            Next
                            sw.Close()
                            sw.Dispose()
                            sw = Nothing
                        End If
                    Next fileIndex
                Else
                    Call AddMessage(Errs, "0", MsgBoxStyle.Information, "仕様違い目次ファイルがありませんでした。")
                End If
                ' A book with no messages still gets an explicit completion line, so its log entry
                ' is never empty.
                If (Errs.Length = 0) Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Information, "エラーはありませんでした。処理を終了します。")

                End If

                Call SetEErrs()
                ' ArrangeMessage merges the header, messages and footer into wErrRec, which
                ' AddTextFile1 then writes to Err.txt in the output folder.
                ArrangeMessage(Errs, FErrs, EErrs, wErrRec)
                If AllFolder Then
                    ErrFileName = DestFolder & "\Err.txt"
                    AddTextFile1(ErrFileName, wErrRec, ErrRecFileName)
                Else
                    ErrFileName = m_SRC & "\Err.txt"
                    AddTextFile1(ErrFileName, wErrRec, ErrRecFileName)
                End If
            Next iJobID

        Catch ex As Exception
            ' Any unexpected exception ends the whole run, and Finally then writes the log.
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "aftama変換処理中にｴﾗｰが発生しました。" & ex.Message)
            isErr = True
        Finally
            ' Books that succeeded already wrote their log inside the loop, so Finally writes only
            ' when a failure left messages unwritten.
            If isErr Then
                ArrangeMessage(Errs, FErrs, EErrs, wErrRec)
                If AllFolder Then
                    ErrFileName = DestFolder & "\Err.txt"
                    AddTextFile1(ErrFileName, wErrRec, Nothing)
                Else
                    ErrFileName = m_SRC & "\Err.txt"
                    AddTextFile1(ErrFileName, wErrRec, Nothing)
                End If
            End If

            Me.Cursor = Cursors.Default
        End Try
lblEnd:
    End Sub

    ''' <summary>
    ''' Fills the caller's six-slot array in place, since the array reference is shared even though
    ''' it is passed ByVal. Slot 0 comes from column 23 of the first parts-list row, slot 1 from
    ''' column 22, and slots 2 to 5 all from column 21. With no parts-list rows all six stay empty.
    ''' </summary>
    Private Sub GetBookData(ByVal sBooks() As String)

        sBooks(0) = "" '機体
        sBooks(1) = "" '章番号のタイプ
        sBooks(2) = "" '章番号のタイトル
        sBooks(3) = "" '各号機（始めの5ケタ）
        sBooks(4) = "" '各号機（始めの5ケタ）
        sBooks(5) = "" '各号機（始めの5ケタ）

        If (m_PLcsv_cnt > 0) Then
            sBooks(0) = m_PLcsv(0).strItem(23)
            sBooks(1) = m_PLcsv(0).strItem(22)
            sBooks(2) = m_PLcsv(0).strItem(21)
            sBooks(3) = m_PLcsv(0).strItem(21)
            sBooks(4) = m_PLcsv(0).strItem(21)
            sBooks(5) = m_PLcsv(0).strItem(21)
        End If
    End Sub

    ''' <summary>
    ''' Fills blank parts-list fields from fallbacks and flags unit-book parts, changing m_PLcsv in
    ''' place for every later generator. Returns 0, or -1 if an exception occurred partway, with
    ''' earlier rows already changed.
    ''' </summary>
    Private Function setTitleRef() As Integer
        Try

            For idata As Integer = 0 To m_PLcsv_cnt - 1

                ' Column 2 falls back to column 3, and columns 7 and 24 both fall back to column
                ' 8, so a row with only column 8 filled ends with the same value in 7, 8 and 24.
                If m_PLcsv(idata).strItem(2).Length = 0 Then
                    m_PLcsv(idata).strItem(2) = m_PLcsv(idata).strItem(3)
                End If
                '図番が空の時、サプスト図番で置き換える
                If m_PLcsv(idata).strItem(7).Length = 0 Then
                    m_PLcsv(idata).strItem(7) = m_PLcsv(idata).strItem(8)
                End If

                'dawing用図番が空の場合にサプスト図番で置き換える
                If m_PLcsv(idata).strItem(24).Length = 0 Then
                    m_PLcsv(idata).strItem(24) = m_PLcsv(idata).strItem(8)
                End If
                'UNITﾌﾞｯｸ項目のセット
                For unitcsv_Idx As Integer = 0 To m_UnitCSV_cnt - 1
                    ' Column 15 becomes "1" when the part number in column 6 equals the trimmed
                    ' first column of any RefertoUnit row; setPLRecs then emits a LinkParts record
                    ' for that part.
                    If Trim(m_UnitCSV(unitcsv_Idx).strItem(0)) = m_PLcsv(idata).strItem(6) Then
                        m_PLcsv(idata).strItem(15) = "1"
                        Exit For
                    End If
                Next unitcsv_Idx
            Next idata

            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds m_Index_rec from scratch. A book header record comes first, followed either by
    ''' chapter-driven records or, when there is no chapter file, by one record per page from
    ''' setSection. Errors are logged, and the records built so far stay.
    ''' </summary>
    Private Sub setIndexRecs(ByVal sBook() As String, ByVal wBookID As String)
        Dim idata As Integer
        Dim i As Integer
        Dim bufStr1 As String
        Dim sChapter() As String
        Dim wChapName As String
        Dim wSubName As String
        Dim wRec As String


        Try
            ReDim sChapter(3)

            m_Index_cnt = 1

            ReDim m_Index_rec(m_Index_cnt - 1)

            wRec = sBook(0)
            wRec = wRec & vbTab & sBook(1)
            wRec = wRec & vbTab & sBook(2)
            '機体番号
            If Len(sBook(0)) > 3 Then
                wRec = wRec & vbTab & sBook(0) & Space(1) & sBook(3)
                wRec = wRec & vbTab & sBook(0) & Space(1) & sBook(4)
                wRec = wRec & vbTab & sBook(0) & Space(1) & sBook(5)
            Else
                'unitﾌﾞｯｸ
                Dim unitBookID_Name As String = GetUnitBookName(sBook(0))
                If Len(Trim(unitBookID_Name)) > 0 Then
                    wRec = wRec & vbTab & sBook(3) & Space(1) & unitBookID_Name
                    wRec = wRec & vbTab & sBook(4) & Space(1) & unitBookID_Name
                    wRec = wRec & vbTab & sBook(5) & Space(1) & unitBookID_Name
                Else
                    wRec = wRec & vbTab & sBook(3)
                    wRec = wRec & vbTab & sBook(4)
                    wRec = wRec & vbTab & sBook(5)
                End If
            End If

            m_Index_rec(m_Index_cnt - 1) = wRec

            ' Without chapter rows, setSection appends the per-page records and the chapter logic
            ' is skipped.
            If m_ChapterFCSV_cnt = 0 Then
                Call setSection()
                Exit Sub
            End If

            '目次の作成（節、項 or 節、CF項、項）
            '項目情報あり
            For idata = 0 To m_ChapterFCSV_cnt - 1

                ' A chapter heading (the first four columns) is written only when it differs from
                ' the last one written, so consecutive rows of one chapter share a single heading.
                ' sChapter starts as Nothing, which VB compares equal to an empty string.
                If (m_ChapterFCSV(idata).strItem(0) <> sChapter(0)) Or _
                (m_ChapterFCSV(idata).strItem(1) <> sChapter(1)) Or _
                (m_ChapterFCSV(idata).strItem(2) <> sChapter(2)) Or _
                (m_ChapterFCSV(idata).strItem(3) <> sChapter(3)) Then

                    m_Index_cnt = m_Index_cnt + 1
                    ReDim Preserve m_Index_rec(m_Index_cnt - 1)
                    m_Index_rec(m_Index_cnt - 1) = m_ChapterFCSV(idata).strItem(0) & vbTab & m_ChapterFCSV(idata).strItem(1) & vbTab & m_ChapterFCSV(idata).strItem(2) & vbTab & m_ChapterFCSV(idata).strItem(3)

                    For i = 0 To 3
                        sChapter(i) = m_ChapterFCSV(idata).strItem(i)
                    Next i

                End If

                ' Page tracking restarts for each chapter row, so the same page can appear under
                ' several chapter rows.
                wChapName = ""
                wSubName = ""

                For i = 0 To m_PLcsv_cnt - 1
                    ' A parts-list row joins a chapter row when the first character of its column
                    ' 0 equals the first character of the chapter's column 4; for example, column
                    ' 0 "3A" joins a chapter row whose column 4 is "3".
                    If Strings.Left(m_ChapterFCSV(idata).strItem(4), 1) = Strings.Left(Trim(m_PLcsv(i).strItem(0)), 1) Then

                        ' Consecutive rows with the same column 0 and page collapse into one
                        ' record. The record starts with a tab, leaving the first column empty,
                        ' then holds chapter columns 4 to 7, the page, column 0, three titles
                        ' combined with the page, and the raw columns 2, 3, 4, 12 and 13.
                        If (Trim(m_PLcsv(i).strItem(0)) <> wChapName) Or _
                        (Trim(m_PLcsv(i).strItem(1)) <> wSubName) Then

                            m_Index_cnt = m_Index_cnt + 1
                            ReDim Preserve m_Index_rec(m_Index_cnt - 1)

                            bufStr1 = vbTab & m_ChapterFCSV(idata).strItem(4)
                            bufStr1 = bufStr1 & vbTab & m_ChapterFCSV(idata).strItem(5)
                            bufStr1 = bufStr1 & vbTab & m_ChapterFCSV(idata).strItem(6)
                            bufStr1 = bufStr1 & vbTab & m_ChapterFCSV(idata).strItem(7)

                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(1))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(0))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(2)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(3)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(4)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(2))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(3))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(4))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(12))
                            bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(i).strItem(13))

                            m_Index_rec(m_Index_cnt - 1) = bufStr1

                            wChapName = Trim(m_PLcsv(i).strItem(0))
                            wSubName = Trim(m_PLcsv(i).strItem(1))

                        End If
                    End If
                Next
            Next idata

        Catch ex As Exception
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "目次ﾚｺｰﾄﾞ作成中にｴﾗｰが発生しました。" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds m_OutReferenceBook_Recs for one derived-book CSV. Row 0 supplies a six-column header,
    ''' and each later row names a page in column 0. The first parts-list row on that page is
    ''' expanded under every chapter row whose column 4 starts with the same character as the part's
    ''' column 0. Returns 0 on success, or -1 on no rows, only a header row, or an exception.
    ''' </summary>
    Private Function CreateReferenceBook(ByVal FileName As String) As Integer
        Dim i As Long
        Dim il As Long
        Dim u As Integer
        Dim iRet As Integer
        Dim idata As Long
        Dim sChapter() As String
        Dim wRec As String

        Try
            sChapter = New String(3) {}

            ' The loader's return value is not checked; the count tests below also catch a file
            ' that could not be opened, since the loader zeroes the count before opening it.
            iRet = getDerivedBooksCSVData(FileName)

            If (m_DerivedBooksCSV_cnt = 0) Then
                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "仕様違い目次ファイルにデータがありませんでした。ファイル名" & FileName)
                Return -1
            End If
            If (m_DerivedBooksCSV_cnt = 1) Then
                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "仕様違い目次ファイルにブック関連データ以外のレコードがありませんでした。ファイル名" & FileName)
                Return -1
            End If

            m_OutReferenceBook_cnt = 1

            ReDim m_OutReferenceBook_Recs(m_OutReferenceBook_cnt - 1)
            m_OutReferenceBook_Recs(0) = m_DerivedBooksCSV(0).strItem(0) & vbTab & m_DerivedBooksCSV(0).strItem(1) & vbTab & m_DerivedBooksCSV(0).strItem(2) & vbTab & m_DerivedBooksCSV(0).strItem(3) & vbTab & m_DerivedBooksCSV(0).strItem(4) & vbTab & m_DerivedBooksCSV(0).strItem(5)

            For idata = 1 To m_DerivedBooksCSV_cnt - 1
                For i = 0 To m_PLcsv_cnt - 1
                    '部品表レコードを検索する
                    If Trim(m_DerivedBooksCSV(idata).strItem(0)) = Trim(m_PLcsv(i).strItem(1)) Then
                        ' Chapter headings are tracked across all rows of the file, so a heading
                        ' is repeated only when the chapter changes between consecutive emitted
                        ' items.
                        For il = 0 To m_ChapterFCSV_cnt - 1
                            '章節定義レコードを検索する
                            If Strings.Left(m_ChapterFCSV(il).strItem(4), 1) = Strings.Left(Trim(m_PLcsv(i).strItem(0)), 1) Then
                                If (m_ChapterFCSV(il).strItem(0) <> sChapter(0)) Or _
                                (m_ChapterFCSV(il).strItem(1) <> sChapter(1)) Or _
                                (m_ChapterFCSV(il).strItem(2) <> sChapter(2)) Or _
                                (m_ChapterFCSV(il).strItem(3) <> sChapter(3)) Then
                                    m_OutReferenceBook_cnt = m_OutReferenceBook_cnt + 1
                                    ReDim Preserve m_OutReferenceBook_Recs(m_OutReferenceBook_cnt - 1)
                                    '章節情報
                                    m_OutReferenceBook_Recs(m_OutReferenceBook_cnt - 1) = m_ChapterFCSV(il).strItem(0) & vbTab & m_ChapterFCSV(il).strItem(1) & vbTab & m_ChapterFCSV(il).strItem(2) & vbTab & m_ChapterFCSV(il).strItem(3)


                                    For u = 0 To 3
                                        sChapter(u) = m_ChapterFCSV(il).strItem(u)
                                    Next u
                                End If
                                '項目
                                m_OutReferenceBook_cnt = m_OutReferenceBook_cnt + 1
                                ReDim Preserve m_OutReferenceBook_Recs(m_OutReferenceBook_cnt - 1)

                                wRec = vbTab & m_ChapterFCSV(il).strItem(4)
                                wRec = wRec & vbTab & m_ChapterFCSV(il).strItem(5)
                                wRec = wRec & vbTab & m_ChapterFCSV(il).strItem(6)
                                wRec = wRec & vbTab & m_ChapterFCSV(il).strItem(7)
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(1))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(0))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(2)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(3)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(1)) & Space(1) & Trim(m_PLcsv(i).strItem(4)) & Space(1) & Trim(m_PLcsv(i).strItem(12)) & Space(1) & Trim(m_PLcsv(i).strItem(13))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(2))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(3))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(4))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(12))
                                wRec = wRec & vbTab & Trim(m_PLcsv(i).strItem(13))

                                m_OutReferenceBook_Recs(m_OutReferenceBook_cnt - 1) = wRec

                            End If
                        Next il
                        ' Only the first parts-list row of the page is used.
                        Exit For
                    End If
                Next i
            Next idata
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Returns the illustration file names for one page as one string with a tab before each name,
    ''' or an empty string when none are found. Names come from mapping rows whose first column
    ''' equals the page, then from illustration-folder files whose name contains a reformatted page
    ''' number. PDF-folder names are added last, and only if the folder gave no hit and CHKPDF is
    ''' "Y".
    ''' </summary>
    Public Function setIllust(ByVal sPage As String) As String
        Dim i As Integer
        Dim j As Integer
        Dim illustItem() As String
        Dim wPage As String
        Dim sExte As String
        Dim iRet As Long
        Dim wFoundFlg As Boolean

        setIllust = ""

        'ページ番号に一致するイラストファイル名をセットする
        For i = 0 To m_MappingCSV_cnt - 1
            If m_MappingCSV(i).strItem(0) = sPage Then
                'ページ番号が一致する
                'ファイル名は複数のこともある
                If Trim(m_MappingCSV(i).strItem(1)) = "" Then
                    ' An empty file column stops the mapping scan, so later mapping rows for the
                    ' same page are not used.
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ﾏｯﾋﾟﾝｸﾞﾌｧｲﾙ内で、該当するﾌｧｲﾙがありませんでした。　ページ番号" & sPage)
                    Exit For
                End If

                sExte = ""
                ' The extension test is made on the whole column, not on each name: "A1,B2" gives
                ' tab A1.svg tab B2.svg, but "A1,B2.svg" adds no extension to A1.
                If Strings.Right(Trim(m_MappingCSV(i).strItem(1)), 4) <> ".svg" _
                And Strings.Right(Trim(m_MappingCSV(i).strItem(1)), 4) <> ".pdf" Then
                    sExte = ".svg"
                End If

                illustItem = Split(m_MappingCSV(i).strItem(1), ",")

                For j = 1 To illustItem.Length
                    If illustItem(j - 1) <> "" Then
                        setIllust = setIllust & vbTab & Trim(illustItem(j - 1)) & sExte
                    End If
                Next
            End If
        Next

        'イラストフォルダからページ番号を含むファイル名をセットする
        wFoundFlg = False

        For i = 0 To wIllustFiles.Length - 1
            'PAGE番号の形式が変更になった(複数のハイフンを単一に)
            wPage = Strings.Left(sPage, 7) & "-" & Strings.Right(sPage, 2)

            ' The page is rebuilt from its first seven and last two characters, so "12-3456-7-01"
            ' becomes "12-3456-01", and a file matches when its name contains that text anywhere.
            iRet = InStr(Path.GetFileNameWithoutExtension(wIllustFiles(i)), wPage)
            If iRet > 0 Then
                ' A folder hit is reported with a .svg extension, whatever the file's real
                ' extension.
                setIllust = setIllust & vbTab & Path.GetFileNameWithoutExtension(wIllustFiles(i)) & ".svg"
                wFoundFlg = True
            End If
        Next

        ' Mapping hits do not count here; only a folder hit stops the PDF fallback.
        If wFoundFlg = False Then
            'イラストファイルがない場合、PDFを見に行く
            If (m_CHKPDF = "Y") AndAlso wPDFFiles IsNot Nothing Then
                For i = 0 To wPDFFiles.Length - 1
                    'PAGE番号の形式が変更になった(複数のハイフンを単一に)
                    wPage = Strings.Left(sPage, 7) & "-" & Strings.Right(sPage, 2)
                    iRet = InStr(Path.GetFileNameWithoutExtension(wPDFFiles(i)), wPage)
                    If iRet > 0 Then
                        setIllust = setIllust & vbTab & Path.GetFileNameWithoutExtension(wPDFFiles(i)) & ".pdf"
                    End If
                Next
            End If

        End If
    End Function

    ''' <summary>
    ''' Writes one "&lt;page&gt;.TXT", and when links exist one "&lt;page&gt;_LinkList.TXT", for
    ''' each run of consecutive parts-list rows sharing column 1. It first loads link rows from each
    ''' Excel workbook whose model matches the book's model. Each page file starts with a header row
    ''' of page titles and the names from setIllust, then has one row per part; link lists hold
    ''' LinkNews2 rows from the Excel data and LinkParts rows for unit-book parts.
    ''' </summary>
    Public Sub setPLRecs(ByVal sBook() As String, ByVal plPath As String)
        Dim xlApp As Object     'アプリケーション 
        Dim xlBook As Object    '個々のブック 
        Dim xlSheetIndex As Object  '指定シート 
        Dim idata As Long
        Dim sw As StreamWriter
        Dim bfolder As String
        Dim ifolder As Integer
        Dim IsStartPg As Boolean
        Dim PreItem() As String
        Dim wLink As OHMPages
        Dim iLinkCnt As Integer
        Dim isMapping As Boolean
        Dim iVal As Integer
        Dim wQTYst As String
        Dim wQTYI As String
        Dim wRec As String
        Dim wStr As String

        Try
            IsStartPg = True
            m_OHXLS_cnt = 0
            If (txtOHXLSFolder.Text <> "") Then
                ' The trailing "*" lists .xlsx files as well as .xls, on every platform.
                m_OHXLSFiles = Directory.GetFiles(txtOHXLSFolder.Text, "*.xls*", SearchOption.TopDirectoryOnly)
                ' With no Excel folder, m_OHXLS stays empty and isMapping stays False, so no
                ' LinkNews2 records are made.
                isMapping = False
                If m_OHXLSFiles.Length > 0 Then
                    For idata = 0 To m_OHXLSFiles.Length - 1
                        Dim w_OHMBook As OHMInfo
                        w_OHMBook = GetBookInfoFromOHMExcelFile(m_OHXLSFiles(idata))
                        ' Only workbooks whose LinkModel equals the first five characters of the
                        ' model are opened; for example, model "ABCDE12" matches LinkModel
                        ' "ABCDE".
                        If (w_OHMBook.LinkModel = Strings.Left(sBook(0), 5)) Then
                            ' Excel is late-bound: a new instance is started for each matching
                            ' workbook, only its first worksheet is read, and the instance is quit
                            ' afterwards.
                            xlApp = CreateObject("Excel.Application")    'Excelのアプリケーションを取得 
                            'エクセルファイルを開く

                            xlApp.Workbooks.Open(m_OHXLSFiles(idata))

                            xlBook = xlApp.ActiveWorkbook    'ブックをセット 

                            'シートの取得　[Sheets]コレクションは使わない。
                            xlSheetIndex = xlBook.Worksheets(1)    'シートをインデックスでセット 
                            iVal = ADDOHXLSDB(xlSheetIndex, w_OHMBook.BookID)
                            If m_OHXLS_cnt > 0 Then
                                isMapping = True
                            End If

                            ' Turning alerts off before Close stops Excel from asking to save,
                            ' which would block the automation.
                            xlApp.DisplayAlerts = False ' 警告メッセージを表示しないように設定

                            xlBook.Close()
                            xlApp.Application.Quit()    'アプリケーションを終了 

                            xlBook = Nothing
                            xlApp = Nothing

                        End If
                    Next
                End If
            End If

            ' bfolder starts as Nothing, which VB compares equal to an empty string, so the first
            ' row with a non-empty page opens the first page buffer.
            m_OutLink_cnt = 0
            m_OutPL_cnt = 0
            For idata = 0 To m_PLcsv_cnt - 1
                If Trim(m_PLcsv(idata).strItem(1)) <> bfolder Then
                    ' On a page change, the finished page is flushed before its buffers are reset;
                    ' the last page is flushed after the loop.
                    If m_OutPL_cnt > 0 Then
                        sw = New StreamWriter(path:=plPath & "\" & bfolder & ".TXT")
                        For ifolder = 0 To m_OutPL_cnt - 1
                            sw.WriteLine(m_OutPL_Rec(ifolder))
                        Next
                        sw.Close()
                        sw.Dispose()
                        sw = Nothing
                    End If

                    'PDFﾘﾝｸファイル（ファイル数があれば出力）
                    If m_OutLink_cnt > 0 Then
                        sw = New StreamWriter(path:=plPath & "\" & bfolder & "_LinkList.TXT")
                        For ifolder = 0 To m_OutLink_cnt - 1
                            sw.WriteLine(m_OutLink_Recs(ifolder))
                        Next
                        sw.Close()
                        sw.Dispose()
                        sw = Nothing
                    End If

                    'PLﾌｧｲﾙ用バッファ初期化
                    m_OutPL_cnt = 1
                    ' Shrinks the buffer to the single header slot, which is filled below.
                    ReDim Preserve m_OutPL_Rec(m_OutPL_cnt - 1)
                    m_OutLink_cnt = 0
                    wRec = Trim(m_PLcsv(idata).strItem(1))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(0))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(2)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(3)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(4)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(2))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(3))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(4))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(12))
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(13))

                    ' The header row carries every illustration name returned for the page as
                    ' extra tab-separated columns.
                    wStr = setIllust(Trim(m_PLcsv(idata).strItem(1)))
                    If (wStr <> "") Then
                        wRec = wRec & wStr
                    Else
                        ' Keeps an empty illustration column when setIllust found nothing.
                        wRec = wRec & ControlChars.Tab
                    End If

                    m_OutPL_Rec(m_OutPL_cnt - 1) = wRec

                    bfolder = Trim(m_PLcsv(idata).strItem(1))
                End If

                m_OutPL_cnt = m_OutPL_cnt + 1
                ReDim Preserve m_OutPL_Rec(m_OutPL_cnt - 1)

                ' PreItem is created once per call and carries item numbering across pages, so
                ' SetItem expands a leading-hyphen item against the previous row even across a
                ' page change.
                If IsStartPg Then
                    ReDim PreItem(0)
                    PreItem(0) = ""
                    IsStartPg = False
                End If

                wRec = Trim(m_PLcsv(idata).strItem(1))
                ' Item column 5 goes through SetItem, which expands shortened hierarchical item
                ' numbers.
                wRec = wRec & ControlChars.Tab & SetItem(Trim(m_PLcsv(idata).strItem(5)), PreItem)
                wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(6))
                wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(7))
                wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(8))      'dawing用図番
                wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(24))

                ' SetQty splits the quantity in column 9 into the two output columns that follow.
                SetQty(Trim(m_PLcsv(idata).strItem(9)), wQTYst, wQTYI)
                wRec = wRec & ControlChars.Tab & wQTYst
                wRec = wRec & ControlChars.Tab & wQTYI
                wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(14))
                ' The flag column is "1" when either the rate in column 10 or the option in column
                ' 11 is exactly "X", and empty otherwise; both raw values follow it.
                If (Trim(m_PLcsv(idata).strItem(10)) = "X") Or (Trim(m_PLcsv(idata).strItem(11)) = "X") Then
                    wRec = wRec & ControlChars.Tab & "1"
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(10))     'レート
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(11))     'オプション
                Else
                    wRec = wRec & ControlChars.Tab & ""
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(10))     'レート
                    wRec = wRec & ControlChars.Tab & Trim(m_PLcsv(idata).strItem(11))     'オプション
                End If
                m_OutPL_Rec(m_OutPL_cnt - 1) = wRec

                'Pdfﾌｧｲﾙのﾘﾝｸ情報を作成する　Start
                iLinkCnt = 0
                ' LinkNews2 records need a part number and at least one loaded Excel row. Each
                ' Excel row whose column C equals the part number yields one record with its book
                ' ID and its column A value plus ".pdf".
                If Len(Trim(m_PLcsv(idata).strItem(6))) > 0 And isMapping Then

                    'BookID、PDFファイル名をセットする
                    wLink = GetOHPDFFile(Trim(m_PLcsv(idata).strItem(6)))
                    If wLink.Length > 0 Then
                        For iLinkCnt = 0 To wLink.Length - 1
                            'データ格納
                            m_OutLink_cnt = m_OutLink_cnt + 1
                            ReDim Preserve m_OutLink_Recs(m_OutLink_cnt - 1)

                            wRec = "LinkNews2"
                            wRec = wRec & vbTab & Trim(m_PLcsv(idata).strItem(6))
                            wRec = wRec & vbTab
                            wRec = wRec & vbTab & Trim(wLink.OHMPage(iLinkCnt).BookID)
                            wRec = wRec & vbTab & Trim(wLink.OHMPage(iLinkCnt).PDF) & ".pdf"
                            wRec = wRec & vbTab
                            wRec = wRec & vbTab
                            m_OutLink_Recs(m_OutLink_cnt - 1) = wRec
                        Next iLinkCnt
                    End If
                End If
                'Pdfﾌｧｲﾙのﾘﾝｸ情報を作成する　End

                'UNITブックファイルのリンク情報レコードを作成する
                If Trim(m_PLcsv(idata).strItem(15)) = "1" Then
                    'データ格納
                    m_OutLink_cnt = m_OutLink_cnt + 1
                    ReDim Preserve m_OutLink_Recs(m_OutLink_cnt - 1)
                    ' A LinkParts record uses the first three characters of the part number as the
                    ' linked book type and the full number as the target.
                    wRec = "LinkParts"
                    wRec = wRec & vbTab & Trim(m_PLcsv(idata).strItem(6))
                    wRec = wRec & vbTab
                    wRec = wRec & vbTab & Strings.Left(m_PLcsv(idata).strItem(6), 3)
                    wRec = wRec & vbTab & Trim(m_PLcsv(idata).strItem(6))
                    wRec = wRec & vbTab
                    wRec = wRec & vbTab
                    m_OutLink_Recs(m_OutLink_cnt - 1) = wRec
                End If
            Next idata
            ' Flushes the last page; with no parts-list rows the count is still zero from the
            ' reset above, so nothing is written.
            If m_OutPL_cnt > 0 Then
                'PLﾌｧｲﾙ出力チェック
                sw = New StreamWriter(plPath & "\" & bfolder & ".TXT")
                For ifolder = 0 To m_OutPL_cnt - 1
                    sw.WriteLine(m_OutPL_Rec(ifolder))
                Next
                sw.Close()
                sw.Dispose()
                sw = Nothing
            End If

            'PDFﾘﾝｸファイル（ファイル数があれば出力）
            If m_OutLink_cnt > 0 Then
                sw = New StreamWriter(plPath & "\" & bfolder & "_LinkList.TXT")
                For ifolder = 0 To m_OutLink_cnt - 1
                    sw.WriteLine(m_OutLink_Recs(ifolder))
                Next
                sw.Close()
                sw.Dispose()
                sw = Nothing
            End If

        Catch ex As Exception
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "部品表ﾚｺｰﾄﾞ作成中にｴﾗｰが発生しました。" & ex.Message)
        Finally
            ' A workbook that failed to open still leaves its Excel instance running.
            If xlApp IsNot Nothing Then xlApp.Application.Quit()
        End Try
    End Sub

    ''' <summary>
    ''' Appends one index record for each run of consecutive parts-list rows sharing column 1; it is
    ''' used when no chapter definitions exist. Each record starts with the literal text Nothing and
    ''' two empty columns, then carries the same page fields that setIndexRecs writes.
    ''' </summary>
    Public Sub setSection()
        Dim bfolder As String
        Dim idata As Integer
        Dim bufStr As String

        '目次の作成（節、項 or 節、CF項、項）
        '項目情報がない場合

        bfolder = ""

        For idata = 0 To m_PLcsv_cnt - 1
            If Trim(m_PLcsv(idata).strItem(1)) <> bfolder Then
                m_Index_cnt = m_Index_cnt + 1
                ReDim Preserve m_Index_rec(m_Index_cnt - 1)

                '項目
                bufStr = "Nothing"
                bufStr = bufStr & vbTab & vbTab
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(1))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(0))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(2)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(3)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(1)) & Space(1) & Trim(m_PLcsv(idata).strItem(4)) & Space(1) & Trim(m_PLcsv(idata).strItem(12)) & Space(1) & Trim(m_PLcsv(idata).strItem(13))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(2))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(3))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(4))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(12))
                bufStr = bufStr & vbTab & Trim(m_PLcsv(idata).strItem(13))

                m_Index_rec(m_Index_cnt - 1) = bufStr

                bfolder = Trim(m_PLcsv(idata).strItem(1))
            End If
        Next idata
    End Sub


    ''' <summary>
    ''' Expands an item number in which leading hyphens stand for levels taken from the previous
    ''' item. The hyphen count sets the depth: the levels before the last come from PreItem, the
    ''' last level is the text after the final hyphen, and PreItem is replaced with the result.
    ''' After "1", "-A" gives "1-A", then "--B" gives "1-A-B", then "-C" gives "1-C"; a lone "-" is
    ''' returned unchanged and leaves PreItem alone.
    ''' </summary>
    Private Function SetItem(ByVal wItem As String, ByRef PreItem As String()) As String
        Dim ikm As Long
        Dim icnt As Long
        Dim icntx As Long
        Dim strSItem() As String  'ハイフンを含む項目
        Dim strVItem() As String    '結合項目

        SetItem = ""

        '行が変わった場合、前の項目と比較して、出力する項目を調べる
        If Trim(wItem) = "-" Then
            'ﾊｲﾌﾝのみの場合
            SetItem = wItem
            Exit Function
        Else
            ' Text before the last hyphen is not kept, so "2-5" after "1" gives "1-5".
            If InStr(1, wItem, "-") Then
                'ハイフンを含んでいる場合
                ikm = Len(wItem)
                icnt = 1
                icntx = 0
                Do While icnt <= ikm

                    If Mid(wItem, icnt, 1) = "-" Then
                        icntx = icntx + 1
                    End If
                    icnt = icnt + 1

                Loop
                ReDim strVItem(icntx)
                strSItem = Split(wItem, "-")
            Else
                ReDim strVItem(0)
                ReDim strSItem(0)
                strSItem(0) = wItem
            End If

            ' Copies inherited levels until the new depth is filled. If the new item is deeper
            ' than the previous one, the missing levels stay Nothing and join as empty text, so
            ' "--B" after "1" gives "1--B".
            For icnt = 0 To UBound(PreItem)
                strVItem(icnt) = PreItem(icnt)

                If UBound(strVItem) = icnt Then
                    Exit For
                End If
            Next

            strVItem(UBound(strVItem)) = strSItem(UBound(strSItem))
            ReDim PreItem(UBound(strVItem))

            For icnt = 0 To UBound(PreItem)
                PreItem(icnt) = strVItem(icnt)
            Next

            'ハイフン＋項目を結合する
            For icnt = 0 To UBound(strVItem)
                SetItem = SetItem & strVItem(icnt)
                If icnt <> UBound(strVItem) Then
                    SetItem = SetItem & "-"
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Collects every Excel row whose column C equals the trimmed part number and returns its book
    ''' ID and column A; Length is 0 when nothing matches or on error.
    ''' </summary>
    Private Function GetOHPDFFile(ByVal PNum As String) As OHMPages
        Try
            Dim i As Long

            GetOHPDFFile.Length = 0
            For i = 0 To m_OHXLS_cnt - 1
                If m_OHXLS(i).strItem(3) = Trim(PNum) Then
                    GetOHPDFFile.Length = GetOHPDFFile.Length + 1
                    ReDim Preserve GetOHPDFFile.OHMPage(GetOHPDFFile.Length - 1)
                    GetOHPDFFile.OHMPage(GetOHPDFFile.Length - 1).BookID = m_OHXLS(i).strItem(0)
                    GetOHPDFFile.OHMPage(GetOHPDFFile.Length - 1).PDF = m_OHXLS(i).strItem(1)
                End If
            Next
        Catch ex As Exception
            GetOHPDFFile.Length = 0
            Exit Function
        End Try

    End Function

    '連関項目の書き出し
    Public Sub setReferenceRecs(ByVal sBook() As String)
        ' Builds m_OutRef_Recs: a header built from the model with "U" added, then one record for
        ' each RefertoUnit row whose part number appears in the parts list. The parts list is
        ' searched from the end, so the last row with that part number supplies the page and the
        ' drawing numbers.
        Dim i As Integer
        Dim j As Integer
        Dim bufStr1 As String
        Dim wIllust As String
        Dim wIllustItems() As String

        Try
            '連関項目ファイルの生成
            If m_UnitCSV_cnt = 0 Then Exit Sub

            m_OutRef_cnt = 1
            ReDim m_OutRef_Recs(m_OutRef_cnt - 1)
            ' Header example: model ABC with labels X, Y and Z gives ABCU, ABCU, ABCU, "ABCU X",
            ' "ABCU Y" and "ABCU Z", separated by tabs.
            m_OutRef_Recs(m_OutRef_cnt - 1) = sBook(0) & "U" & vbTab & sBook(0) & "U" & vbTab & sBook(0) & "U" & vbTab & sBook(0) & "U" & Space(1) & sBook(3) & vbTab & sBook(0) & "U" & Space(1) & sBook(4) & vbTab & sBook(0) & "U" & Space(1) & sBook(5)

            For i = 0 To m_UnitCSV_cnt - 1
                For j = m_PLcsv_cnt - 1 To 0 Step -1
                    If Trim(m_PLcsv(j).strItem(6)) = Trim(m_UnitCSV(i).strItem(0)) Then
                        '部品表レコードを検索する

                        m_OutRef_cnt = m_OutRef_cnt + 1
                        ReDim Preserve m_OutRef_Recs(m_OutRef_cnt - 1)
                        bufStr1 = Trim(m_PLcsv(j).strItem(1))
                        'ﾕﾆｯﾄﾌﾞｯｸのID
                        bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(j).strItem(6))
                        bufStr1 = bufStr1 & vbTab
                        bufStr1 = bufStr1 & vbTab
                        'ﾕﾆｯﾄﾌﾞｯｸのタイプ
                        bufStr1 = bufStr1 & vbTab & Strings.Left(Trim(m_PLcsv(j).strItem(6)), 3)
                        'ﾕﾆｯﾄﾌﾞｯｸのID
                        bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(j).strItem(6))
                        wIllust = setIllust(m_PLcsv(j).strItem(6))
                        wIllustItems = Split(wIllust, vbTab)
                        'ｲﾗｽﾄの数
                        bufStr1 = bufStr1 & vbTab & "*" & (wIllustItems.Length - 1)
                        bufStr1 = bufStr1 & vbTab
                        bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(j).strItem(6)) & Space(1) & Trim(m_PLcsv(j).strItem(7))
                        bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(j).strItem(6)) & Space(1) & Trim(m_PLcsv(j).strItem(8))
                        'dawing用図番
                        bufStr1 = bufStr1 & vbTab & Trim(m_PLcsv(j).strItem(6)) & Space(1) & Trim(m_PLcsv(j).strItem(24))

                        m_OutRef_Recs(m_OutRef_cnt - 1) = bufStr1

                        Exit For
                    End If
                Next j

            Next

        Catch ex As Exception
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ﾘﾌｧﾚﾝｽﾘｽﾄﾚｺｰﾄﾞ作成中にｴﾗｰが発生しました。" & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the illustration names of the last mapping row whose first column equals the trimmed
    ''' page, split on comma plus space with double quotes removed; Length is reset to 0 on error.
    ''' </summary>
    Private Function SetIllustFromDB(ByVal sPage As String) As Items
        Dim i As Integer
        Dim arr() As String
        Dim KeyField As String

        Try
            SetIllustFromDB.Length = 0
            For i = 0 To m_MappingCSV_cnt - 1
                If m_MappingCSV(i).strItem(0) = Trim(sPage) Then
                    KeyField = m_MappingCSV(i).strItem(1)
                End If
            Next
            ' Only ", " separates items here, so "A1,B2" stays a single item.
            arr = Split(KeyField, ", ")
            For i = 0 To UBound(arr)
                ReDim Preserve SetIllustFromDB.Item(SetIllustFromDB.Length)
                SetIllustFromDB.Item(SetIllustFromDB.Length) = Replace(arr(i), """", "")
                SetIllustFromDB.Length = SetIllustFromDB.Length + 1
            Next

        Catch ex As Exception
            SetIllustFromDB.Length = 0
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole mapping CSV as Shift_JIS (code page 932) into m_MappingCSV, replacing the
    ''' earlier contents. No header line is skipped and every field is trimmed. Returns 0, or -1 on
    ''' any error, with the rows read before the error left in place.
    ''' </summary>
    Public Function getMappingCSVData(ByVal strFile As String) As Integer
        Dim iValue As Long
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser

        Try
            Dim FILENAME As String = strFile

            parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILENAME, System.Text.Encoding.GetEncoding(932))
            '区切り文字はコンマ
            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            '各フィールドが""で囲まれているか
            parser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後からスペースを取るか
            parser.TrimWhiteSpace = True

            m_MappingCSV_cnt = 0

            Do Until parser.EndOfData = True
                Dim fields() As String = parser.ReadFields()
                m_MappingCSV_cnt = m_MappingCSV_cnt + 1
                ReDim Preserve m_MappingCSV(m_MappingCSV_cnt - 1)

                m_MappingCSV(m_MappingCSV_cnt - 1).Initialize()
                For iValue = 0 To (fields.Count - 1)
                    m_MappingCSV(m_MappingCSV_cnt - 1).strItem(iValue) = Trim(fields(iValue))
                Next iValue
            Loop

            '閉じる
            parser.Close()
            Return 0
        Catch ex As Exception

            Return -1
        Finally
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function


    ''' <summary>
    ''' Reads Chapter.csv as UTF-8 into m_ChapterFCSV, replacing the earlier contents; every line,
    ''' the first included, is data. Columns 0 to 3 form the chapter heading, and the first
    ''' character of column 4 links parts-list rows to it.
    ''' </summary>
    Public Function getChapterCSVData(ByVal strFile As String) As Integer
        Dim iValue As Long
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser

        Try
            Dim FILENAME As String = strFile

            parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILENAME, System.Text.Encoding.UTF8)
            '区切り文字はコンマ
            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            '各フィールドが""で囲まれているか
            parser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後からスペースを取るか
            parser.TrimWhiteSpace = True

            m_ChapterFCSV_cnt = 0

            Do Until parser.EndOfData = True
                Dim fields() As String = parser.ReadFields()
                m_ChapterFCSV_cnt = m_ChapterFCSV_cnt + 1
                ReDim Preserve m_ChapterFCSV(m_ChapterFCSV_cnt - 1)

                m_ChapterFCSV(m_ChapterFCSV_cnt - 1).Initialize()
                For iValue = 0 To (fields.Count - 1)
                    m_ChapterFCSV(m_ChapterFCSV_cnt - 1).strItem(iValue) = fields(iValue)
                Next iValue
            Loop

            '閉じる
            parser.Close()
            Return 0
        Catch ex As Exception

            Return -1
        Finally
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads RefertoUnit.csv as Shift_JIS into m_UnitCSV, replacing the earlier contents; column 0
    ''' holds the part number that setTitleRef and setReferenceRecs match.
    ''' </summary>
    Public Function getUnitCSVData(ByVal strFile As String) As Integer
        Dim iValue As Long
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser

        Try
            Dim FILENAME As String = strFile
            parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILENAME, System.Text.Encoding.GetEncoding(932))
            '区切り文字はコンマ
            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            '各フィールドが""で囲まれているか
            parser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後からスペースを取るか
            parser.TrimWhiteSpace = True

            m_UnitCSV_cnt = 0
            Do Until parser.EndOfData = True
                Dim fields() As String = parser.ReadFields()
                m_UnitCSV_cnt = m_UnitCSV_cnt + 1

                ReDim Preserve m_UnitCSV(m_UnitCSV_cnt - 1)
                m_UnitCSV(m_UnitCSV_cnt - 1).Initialize()

                For iValue = 0 To (fields.Count - 1)
                    m_UnitCSV(m_UnitCSV_cnt - 1).strItem(iValue) = fields(iValue)
                Next iValue
            Loop

            '閉じる
            parser.Close()
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function


    ''' <summary>
    ''' Appends one parts-list file's rows to m_PLcsv as UTF-8, skipping the file's first line as a
    ''' header. The count is not reset here, so the caller zeroes it once per book and successive
    ''' files merge: two files of a header plus three rows each give m_PLcsv_cnt = 6.
    ''' </summary>
    Public Function getPLCSVData(ByVal strFile As String) As Integer
        Dim iValue As Long
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim iRecCnt As Long

        Try
            Dim FILENAME As String = strFile

            parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILENAME, System.Text.Encoding.UTF8)
            '区切り文字はコンマ
            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            '各フィールドが""で囲まれているか
            parser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後からスペースを取るか
            parser.TrimWhiteSpace = True

            iValue = 0
            Do Until parser.EndOfData = True
                Dim fields() As String = parser.ReadFields()
                iValue = iValue + 1
                ' iValue counts lines of this file only, so the header is skipped in every file.
                If iValue > 1 Then
                    m_PLcsv_cnt = m_PLcsv_cnt + 1

                    ReDim Preserve m_PLcsv(m_PLcsv_cnt - 1)
                    m_PLcsv(m_PLcsv_cnt - 1).Initialize()

                    For iRecCnt = 0 To (fields.Count - 1)
                        m_PLcsv(m_PLcsv_cnt - 1).strItem(iRecCnt) = fields(iRecCnt)
                    Next iRecCnt

                End If
            Loop

            '閉じる
            parser.Close()
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads one derived-book CSV as UTF-8 into m_DerivedBooksCSV, replacing the earlier contents;
    ''' the first line is kept because CreateReferenceBook uses it as the header.
    ''' </summary>
    Public Function getDerivedBooksCSVData(ByVal strFile As String) As Integer
        Dim iRecCnt As Long
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser

        Try
            m_DerivedBooksCSV_cnt = 0
            Dim FILENAME As String = strFile
            '
            parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILENAME, System.Text.Encoding.UTF8)
            '区切り文字はコンマ
            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            '各フィールドが""で囲まれているか
            parser.HasFieldsEnclosedInQuotes = True
            '各フィールドの前後からスペースを取るか
            parser.TrimWhiteSpace = True

            Do Until parser.EndOfData = True
                Dim fields() As String = parser.ReadFields()

                m_DerivedBooksCSV_cnt = m_DerivedBooksCSV_cnt + 1

                ReDim Preserve m_DerivedBooksCSV(m_DerivedBooksCSV_cnt - 1)
                m_DerivedBooksCSV(m_DerivedBooksCSV_cnt - 1).Initialize()

                For iRecCnt = 0 To (fields.Count - 1)
                    m_DerivedBooksCSV(m_DerivedBooksCSV_cnt - 1).strItem(iRecCnt) = fields(iRecCnt)
                Next iRecCnt
            Loop

            '閉じる
            parser.Close()
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes a folder through the Scripting FileSystemObject; force also removes read-only
    ''' content. Errors are suppressed, and the function returns the error number, 0 on success.
    ''' </summary>
    Public Function DeleteFolder(ByVal Folder As String, ByVal force As Boolean) As Integer
        On Error Resume Next
        Dim fso As Object
        fso = CreateObject("Scripting.FileSystemObject")
        If force Then
            fso.DeleteFolder(Folder, True)
        Else
            fso.DeleteFolder(Folder, False)
        End If
        DeleteFolder = Err.Number
        Err.Clear()
        fso = Nothing
    End Function

    ''' <summary>
    ''' Creates one folder through FileSystemObject and returns 0 on success or the error number on
    ''' failure. CreateAftamaSrcBook ignores the result, so a folder that could not be made fails
    ''' later at Directory.GetFiles and lands in its Catch.
    ''' </summary>
    Public Function CreateFolder(ByVal Folder As String) As Integer
        On Error GoTo lblErr
        Dim fso As Object
        fso = CreateObject("Scripting.FileSystemObject")
        fso.CreateFolder(Folder)
        fso = Nothing

        Exit Function
lblErr:
        If Err.Number Then
            CreateFolder = Err.Number
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Appends worksheet rows to m_OHXLS, starting at row 1 and stopping at the first row whose
    ''' column A is blank after trimming. Each row stores the book ID and the text of columns A, B
    ''' and C. Returns 0, or -1 on error, with the rows read so far kept.
    ''' </summary>
    Private Function ADDOHXLSDB(ByRef xlsSheet As Microsoft.Office.Interop.Excel.Worksheet, ByRef wBook As String) As Integer
        Dim iDX As Integer
        Dim xlCol As Microsoft.Office.Interop.Excel.Worksheet

        Try
            iDX = 1
            xlCol = xlsSheet
            ' Cells(row, column).Text is the displayed text, so formatted numbers are read as they
            ' appear on screen.
            Do While Len(Trim(xlCol.Cells(iDX, 1).Text)) > 0

                m_OHXLS_cnt = m_OHXLS_cnt + 1
                ReDim Preserve m_OHXLS(m_OHXLS_cnt - 1)
                m_OHXLS(m_OHXLS_cnt - 1).Initialize()

                '4項目
                m_OHXLS(m_OHXLS_cnt - 1).strItem(0) = wBook
                m_OHXLS(m_OHXLS_cnt - 1).strItem(1) = Trim(xlCol.Cells(iDX, 1).Text)
                m_OHXLS(m_OHXLS_cnt - 1).strItem(2) = Trim(xlCol.Cells(iDX, 2).Text)
                m_OHXLS(m_OHXLS_cnt - 1).strItem(3) = Trim(xlCol.Cells(iDX, 3).Text)

                iDX = iDX + 1
            Loop
            xlCol = Nothing
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class
