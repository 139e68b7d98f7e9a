' Reads a campaign Excel workbook through Excel automation and turns it into tab-separated text
' files under a chosen source folder. The two browse handlers fill the path text boxes, and the
' convert handler checks them, calls CreateCampaignBook and then saves both paths to the INI
' settings. The Load handler reads those settings back into the boxes at start-up.
' CreateCampaignBook reads the INDEX and PL sheets, writes one PL file per INDEX row plus a TOC
' index file, and records progress and errors through Addmsg. The collected messages are written
' to Err.txt in the source folder at the end of every run, including failed ones.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Text
Imports System.IO

Public Class frmCampaign

    ''' <summary>
    ''' The Excel instance and the open workbook live in fields so that the Finally block of
    ''' CreateCampaignBook can close and quit them whichever step failed.
    ''' </summary>
    Private oXlsApp As Excel.Application
    Private oXlsBooks As Excel.Workbooks
    Private CBook As Excel.Workbook
    Private IndexSheet As Excel.Worksheet
    Private PLSheet As Excel.Worksheet

    Private FErrs(4) As String     '開始メッセージ
    Private EErrs(3) As String     '終了メッセージ

    Private m_ErrLog As String
    Private ErrRecs() As String
    ''' <summary>
    ''' Log buffer filled by Addmsg; msgCnt is the number of entries in use and is reset together
    ''' with the array at the start of each conversion.
    ''' </summary>
    Private strMsg() As String
    Private msgCnt As Long


    Private Sub btnSetSRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSRC.Click
        ' If the text box holds a path, the dialog opens on it. An unusable path makes the
        ' DirectoryInfo constructor throw, and the Catch reports that in a message box instead of
        ' opening the dialog.
        Dim w_SRC As System.IO.DirectoryInfo
        Try
            If txtSRC.Text.Trim.Length > 0 Then
                w_SRC = New System.IO.DirectoryInfo(txtSRC.Text)
            Else
                ' With an empty box the dialog keeps its own default start folder.
                w_SRC = Nothing
            End If

            With Me.FolderBrowserDialog1
                .Description = "aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞの設定"
                If Not (w_SRC Is Nothing) Then .SelectedPath = w_SRC.FullName
                If .ShowDialog = DialogResult.OK Then
                    txtSRC.Text = .SelectedPath
                End If
            End With
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try

    End Sub

    Private Sub btnSetPLFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetPLFolder.Click
        ' Same pattern as the folder button: the current file, if any, only decides which
        ' directory the dialog starts in.
        Dim w_Excelfile As System.IO.FileInfo
        Try
            If txtExcelFile.Text.Trim.Length > 0 Then
                w_Excelfile = New System.IO.FileInfo(txtExcelFile.Text)
            Else
                w_Excelfile = Nothing
            End If

            With Me.OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True
                ' RestoreDirectory puts the process current directory back after the dialog
                ' closes, so later relative paths are not affected by where the user browsed.
                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If Not (w_Excelfile Is Nothing) Then .InitialDirectory = w_Excelfile.DirectoryName
                ' Cleared so that the dialog does not prefill the name from the last selection.
                .FileName = ""
                .Title = "ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙを選択"
                .Filter = "Excelﾌｧｲﾙ(*.xlsx;*.xls)|*.xlsx;*.xls|すべてのﾌｧｲﾙ(*.*)|*.*"
                .FilterIndex = 1
                If .ShowDialog = DialogResult.OK Then
                    txtExcelFile.Text = .FileName
                End If
            End With
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try

    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    Private Sub btnConvKF_Click(sender As Object, e As EventArgs) Handles btnConvKF.Click
        ' Checks run in order: workbook set, workbook exists, folder set, folder exists. The first
        ' failure moves focus to the offending box and stops before any file is touched.
        If Len(Trim(txtExcelFile.Text)) = 0 Then
            MessageBox.Show("ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙが設定されていません。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExcelFile.Focus()
            Exit Sub
        End If
        If Not (System.IO.File.Exists(txtExcelFile.Text)) Then
            MessageBox.Show("ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙが存在しません。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExcelFile.Focus()
            Exit Sub
        End If

        If Len(Trim(txtSRC.Text)) = 0 Then
            MessageBox.Show("aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞが未入力です。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSRC.Focus()
            Exit Sub
        End If
        If Not (System.IO.Directory.Exists(txtSRC.Text)) Then
            MessageBox.Show("aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞが存在しません。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSRC.Focus()
            Exit Sub
        End If

        ' The return value is not examined, so the paths below are saved and the finish message is
        ' shown even when the run logged errors; the details are only in Err.txt.
        CreateCampaignBook()

        ' The INI gets trimmed values, while CreateCampaignBook reads the text boxes as typed.
        clsAftamaini.CAMPAIGNFILE = txtExcelFile.Text.Trim
        clsAftamaini.CAMPAIGNSRC = txtSRC.Text.Trim
        clsAftamaini.UpdateINIFile()
        ToolStripStatusLabel1.Text = ""
        Me.Refresh()

        MessageBox.Show("処理が終了しました", "処理終了", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Returns 0 when no error was logged and 99 otherwise. Output goes to &lt;source&gt;\&lt;A1 of
    ''' INDEX&gt;\PL\&lt;key&gt;.txt for each INDEX data row and to &lt;source&gt;\&lt;A1 of
    ''' INDEX&gt;\TOC\index.txt. Both are UTF-8 without a byte order mark.
    ''' </summary>
    Private Function CreateCampaignBook() As Integer
        Dim iRet As Integer

        Dim w_pl As Integer
        Dim w_line As Integer
        Dim w_idx As Integer
        Dim w_OutFlg As Boolean

        Dim swIndex_Out As System.IO.StreamWriter
        Dim swPL_OUT As System.IO.StreamWriter

        Dim w_arg() As String

        Dim dthTime As Date
        Dim IndexSheetFlg As Boolean
        Dim PLSheetFlg As Boolean

        Dim TheEncoding As Encoding

        Dim w_todoufukenCD As String

        Try
            ReDim w_arg(5)

            Me.Cursor = Cursors.WaitCursor
            ToolStripStatusLabel1.Text = "ﾌｧｲﾙ取得中"
            Me.Refresh()


            iRet = 0                        'ﾘﾀｰﾝｺｰﾄﾞ=0:正常,ﾘﾀｰﾝｺｰﾄﾞ=99:異常

            m_CAMPAIGNFILE = Me.txtExcelFile.Text
            m_CampaignSRC = Me.txtSRC.Text

            ' A previous log is removed first so that Err.txt reflects only this run. It is
            ' rewritten in the Finally block.
            If File.Exists(m_CampaignSRC & "\Err.txt") Then
                File.Delete(m_CampaignSRC & "\Err.txt")
            End If


            ' strMsg starts with one empty slot and msgCnt 0, so the first Addmsg fills slot 0
            ' without growing the array.
            ReDim ErrRecs(0)
            ReDim strMsg(0)
            msgCnt = 0

            'Err.txt開始ﾒｯｾｰｼﾞ編集
            dthTime = DateTime.Now
            Call Addmsg("<-------- JALVOTEC ｷｬﾝﾍﾟｰﾝﾌﾞｯｸ用Aftamaｿｰｽ作成処理" & dthTime.ToString("g") & "処理開始 -------->")
            Call Addmsg("ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙ:" & m_CAMPAIGNFILE)
            Call Addmsg("aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞ:" & m_CampaignSRC)
            Call Addmsg("---------------------------------------------------------------------------")

            oXlsApp = New Excel.Application
            ' The instance is hidden and alerts are off, so opening and closing the workbook
            ' raises no dialogs.
            oXlsApp.Application.Visible = False
            oXlsApp.Application.DisplayAlerts = False

            ToolStripStatusLabel1.Text = "キャンペーンブック作成中"
            Me.Refresh()
            CBook = oXlsApp.Workbooks.Open(m_CAMPAIGNFILE)

            IndexSheetFlg = False
            PLSheetFlg = False
            ' The loop stops as soon as both sheet names have been seen. Both missing-sheet
            ' messages can be logged in the same run.
            For Each wSheet In CBook.Worksheets
                If wSheet.Name = "INDEX" Then
                    IndexSheetFlg = True
                ElseIf wSheet.Name = "PL" Then
                    PLSheetFlg = True
                End If
                If IndexSheetFlg And PLSheetFlg Then
                    Exit For
                End If
            Next

            If Not (IndexSheetFlg) Then
                Call Addmsg("ｴﾗｰ:" & vbTab & "ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙに INDEXｼｰﾄ がありませんでした。")
                iRet = 99
            End If

            If Not (PLSheetFlg) Then
                Call Addmsg("ｴﾗｰ:" & vbTab & "ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙに PLｼｰﾄ がありませんでした。")
                iRet = 99
            End If

            TheEncoding = New System.Text.UTF8Encoding(False)
            ' Without both sheets nothing is written, and only the log records the problem.
            If IndexSheetFlg And PLSheetFlg Then
                IndexSheet = CBook.Worksheets("INDEX")
                PLSheet = CBook.Worksheets("PL")

                'シートを操作する
                IndexSheet.Cells.Columns.AutoFit()
                PLSheet.Cells.Columns.AutoFit()


                'INDEXｼｰﾄのチェック
                m_Index_cnt = 0
                ' Text is the displayed string of a cell. The columns were auto-fitted just
                ' before, so narrow columns do not display "###" in place of their values.
                If IndexSheet.Cells(1, 1).text <> "" Then
                    w_todoufukenCD = IndexSheet.Cells(1, 1).text

                    ' Rejects names that would leave the source folder, such as "..\x". The
                    ' exception goes to Catch, which logs it.
                    If Not IsInsideFolder(m_CampaignSRC, m_CampaignSRC & "\" & w_todoufukenCD) Then
                        Throw New System.IO.IOException("INDEXｼｰﾄのﾌｫﾙﾀﾞ名が不正です。")
                    End If

                    ' The target folder and its PL and TOC subfolders are created on demand.
                    If Not (System.IO.Directory.Exists(m_CampaignSRC & "\" & w_todoufukenCD)) Then
                        System.IO.Directory.CreateDirectory(m_CampaignSRC & "\" & w_todoufukenCD)
                    End If
                    If Not (System.IO.Directory.Exists(m_CampaignSRC & "\" & w_todoufukenCD & "\PL")) Then
                        System.IO.Directory.CreateDirectory(m_CampaignSRC & "\" & w_todoufukenCD & "\PL")
                    End If
                    If Not (System.IO.Directory.Exists(m_CampaignSRC & "\" & w_todoufukenCD & "\TOC")) Then
                        System.IO.Directory.CreateDirectory(m_CampaignSRC & "\" & w_todoufukenCD & "\TOC")
                    End If

                    ' Every file already in PL and TOC is deleted, so outputs for INDEX rows
                    ' removed since the last run do not remain.
                    For Each foundFile In System.IO.Directory.GetFiles(m_CampaignSRC & "\" & w_todoufukenCD & "\PL")
                        File.Delete(foundFile)
                    Next
                    For Each foundFile In System.IO.Directory.GetFiles(m_CampaignSRC & "\" & w_todoufukenCD & "\TOC")
                        File.Delete(foundFile)
                    Next

                    m_Index_cnt = 1
                    ReDim m_Index_rec(0)
                    ' The header record has six fields: "NOTHING" and A1 to E1. A1 also serves as
                    ' the folder name.
                    m_Index_rec(0) = "NOTHING" & vbTab & IndexSheet.Cells(1, 1).text _
                                     & vbTab & IndexSheet.Cells(1, 2).text _
                                     & vbTab & IndexSheet.Cells(1, 3).text _
                                     & vbTab & IndexSheet.Cells(1, 4).text _
                                     & vbTab & IndexSheet.Cells(1, 5).text


                    w_pl = 2
                    ' Data rows are read from row 2 down to the first row whose column A is blank
                    ' after trimming.
                    While (IndexSheet.Cells(w_pl, 1).text.trim <> "")
                        m_Index_cnt = m_Index_cnt + 1
                        ReDim Preserve m_Index_rec(m_Index_cnt - 1)

                        ' Each data row gives an eleven-field record: "NOTHING", an empty field,
                        ' columns A to D, then five empty fields.
                        m_Index_rec(m_Index_cnt - 1) = "NOTHING" _
                                             & vbTab & "" _
                                             & vbTab & IndexSheet.Cells(w_pl, 1).text _
                                             & vbTab & IndexSheet.Cells(w_pl, 2).text _
                                             & vbTab & IndexSheet.Cells(w_pl, 3).text _
                                             & vbTab & IndexSheet.Cells(w_pl, 4).text _
                                             & vbTab & "" _
                                             & vbTab & "" _
                                             & vbTab & "" _
                                             & vbTab & "" _
                                             & vbTab & ""

                        m_OutPL_cnt = 1
                        ReDim m_OutPL_Rec(0)

                        ' The first line of every PL file repeats the INDEX row's columns A to E.
                        m_OutPL_Rec(0) = IndexSheet.Cells(w_pl, 1).text _
                                            & vbTab & IndexSheet.Cells(w_pl, 2).text _
                                            & vbTab & IndexSheet.Cells(w_pl, 3).text _
                                            & vbTab & IndexSheet.Cells(w_pl, 4).text _
                                            & vbTab & IndexSheet.Cells(w_pl, 5).text

                        w_arg(0) = ""
                        w_line = 1
                        w_OutFlg = False
                        ' Parses as (text = "") = False, so the scan runs until the first PL row
                        ' with a blank column A.
                        While (PLSheet.Cells(w_line, 1).text = "" = False)
                            ' PL rows belong to the INDEX row when their column A equals its key.
                            ' Matching rows with a blank column B still count as part of the block
                            ' but produce no line.
                            If PLSheet.Cells(w_line, 1).text = IndexSheet.Cells(w_pl, 1).text Then
                                w_OutFlg = True
                                If PLSheet.Cells(w_line, 2).text <> "" Then
                                    m_OutPL_cnt = m_OutPL_cnt + 1
                                    ReDim Preserve m_OutPL_Rec(m_OutPL_cnt - 1)
                                    m_OutPL_Rec(m_OutPL_cnt - 1) = PLSheet.Cells(w_line, 1).text

                                    ' A matching row becomes one line of 30 tab-separated cells,
                                    ' columns A to AD.
                                    For w_idx = 2 To 30
                                        m_OutPL_Rec(m_OutPL_cnt - 1) = m_OutPL_Rec(m_OutPL_cnt - 1) & vbTab & PLSheet.Cells(w_line, w_idx).text
                                    Next
                                End If
                            Else
                                ' Only the first contiguous block is read. With PL keys A, A, B, A
                                ' and INDEX key A, rows 1 and 2 are taken, the scan stops at row
                                ' 3, and row 4 is never read.
                                If w_OutFlg Then
                                    GoTo JMPPL_OUT
                                End If
                            End If

                            w_line = w_line + 1
                        End While
JMPPL_OUT:
                        ' m_OutPL_cnt was set to 1 before the scan, so this is always true. An
                        ' INDEX row without any PL match still gets a file holding just the header
                        ' line.
                        If m_OutPL_cnt > 0 Then
                            'PL,TOCﾌｧｲﾙ出力処理
                            Dim w_PLFile As String = m_CampaignSRC & "\" & w_todoufukenCD & "\PL\" & IndexSheet.Cells(w_pl, 1).text & ".txt"
                            ' The file name comes from cell text, so the resolved path is checked
                            ' again against the PL folder. A name such as "..\x" is logged as an
                            ' error and skipped, and processing moves on to the next row.
                            If IsInsideFolder(m_CampaignSRC & "\" & w_todoufukenCD & "\PL", w_PLFile) Then
                                swPL_OUT = New System.IO.StreamWriter(w_PLFile, False, TheEncoding)

                                For w_idx = 0 To m_OutPL_cnt - 1
                                    swPL_OUT.WriteLine(m_OutPL_Rec(w_idx))
                                Next
                                swPL_OUT.Close()

                                Call Addmsg("情報:" & vbTab & IndexSheet.Cells(w_pl, 1).text & ".txtを作成しました。")
                            Else
                                Call Addmsg("ｴﾗｰ:" & vbTab & IndexSheet.Cells(w_pl, 1).text & " はﾌｧｲﾙ名として使用できない為、作成できませんでした。")
                                iRet = 99
                            End If
                        End If
                        w_pl = w_pl + 1
                    End While

                    'Index Write
                    swIndex_Out = New System.IO.StreamWriter(m_CampaignSRC & "\" & w_todoufukenCD & "\TOC\index.txt", False, TheEncoding)
                    ' index.txt holds the header record followed by one record per data row, in
                    ' sheet order.
                    For w_idx = 0 To m_Index_cnt - 1
                        swIndex_Out.WriteLine(m_Index_rec(w_idx))
                    Next
                    swIndex_Out.Close()
                    Call Addmsg("情報:" & vbTab & "index.txtを作成しました。")
                Else
                    Call Addmsg("ｴﾗｰ:" & vbTab & "INDEXｼｰﾄにﾃﾞｰﾀが存在しない為、indexﾌｧｲﾙが作成できませんでした。")
                    iRet = 99
                End If

                Call Addmsg("----------------------------------------------------------")
            End If

            ' iRet is 99 after a missing sheet, a blank A1, a rejected file name or an exception
            ' caught below.
            If iRet <> 99 Then
                Call Addmsg("情報:" & vbTab & "ｴﾗｰはありませんでした。")
            End If
        Catch ex As System.Exception
            ' Any exception ends the whole conversion. Files already written stay in place, and
            ' index.txt is not written if the failure came first.
            Call Addmsg("ｴﾗｰ:" & vbTab & "aftama変換処理中にｴﾗｰが発生しました。" & ex.Message)
            iRet = 99
        Finally
            ' The workbook is closed and the hidden Excel instance quit whether or not an error
            ' occurred. The fields are set to Nothing so that a later run starts fresh.
            If Not (CBook Is Nothing) Then
                CBook.Close()
                CBook = Nothing
            End If
            IndexSheet = Nothing
            PLSheet = Nothing

            If Not (oXlsApp Is Nothing) Then
                ' Alerts are switched back on before Quit, which restores the application setting
                ' changed at start-up.
                oXlsApp.Application.DisplayAlerts = True
                oXlsApp.Quit()
                oXlsApp = Nothing
            End If

            dthTime = DateTime.Now
            Call Addmsg("<-------- JALVOTEC ｷｬﾝﾍﾟｰﾝﾌﾞｯｸ用Aftamaｿｰｽ作成処理" & dthTime.ToString("g") & "処理終了 -------->")

            'ﾒｯｾｰｼﾞ出力
            Dim sr As New System.IO.StreamWriter(m_CampaignSRC & "\Err.txt", False, System.Text.Encoding.GetEncoding("shift_jis"))
            For i As Integer = 0 To strMsg.Length - 1
                sr.WriteLine(strMsg(i))
            Next
            sr.Close()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Restores the last used paths from the INI. m_PLFolder receives the workbook file path and
    ''' m_SRC the source folder.
    ''' </summary>
    Private Sub frmCampaign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'でｨﾚｸﾄﾘｯｸをグローバル変数に設定
        Call clsAftamaini.LoadINIFile()
        txtExcelFile.Text = clsAftamaini.CAMPAIGNFILE
        txtSRC.Text = clsAftamaini.CAMPAIGNSRC
        m_PLFolder = txtExcelFile.Text
        m_SRC = txtSRC.Text
        ToolStripStatusLabel1.Text = ""
        Me.Refresh()

    End Sub



    ''' <summary>
    ''' Fills the five start lines. For iNum 3 and iAll 10, the first line reads "(3/10)". The ByRef
    ''' arguments are only read.
    ''' </summary>
    Private Sub SetFErrs(ByRef iNum As Integer, ByRef iAll As Integer, ByRef w_PLFolder As String, ByRef w_SRC As String)
        'メッセージ１　 件数表示
        FErrs(0) = "(" & CStr(iNum) & "/" & CStr(iAll) & ")"

        'メッセージ２   開始表示
        FErrs(1) = "-------< キャンペーンブック用aftamaソースデータ作成処理開始 >-------" & CStr(Today) & Space(1) & CStr(TimeOfDay)

        'メッセージ３   PL用excelﾌｧｲﾙﾌｫﾙﾀﾞ
        FErrs(2) = "ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙ保存ﾌｫﾙﾀﾞ：" & w_PLFolder

        'メッセージ４   Ver
        FErrs(3) = "aftama用ソースフォルダ：" & w_SRC

        'メッセージ６   区切り線
        FErrs(4) = "-------------------------------------------------------------"
    End Sub

    ''' <summary>
    ''' Fills the four end lines: a separator, the finish line with the current date and time, and
    ''' two lines holding a single space.
    ''' </summary>
    Private Sub SetEErrs()
        'メッセージ１   区切り線
        EErrs(0) = "-------------------------------------------------------------"

        'メッセージ２   終了表示
        EErrs(1) = "-------< キャンペーンブック用aftamaソースデータ作成処理終了 >-------" & CStr(Today) & Space(1) & CStr(TimeOfDay)

        EErrs(2) = " "
        EErrs(3) = " "
    End Sub
    Private Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        ' A separator is appended so that a sibling such as "C:\srcX\a" does not match base
        ' "C:\src". A target equal to the base itself, without a trailing separator, fails the
        ' check.
        ' A path that cannot be resolved, such as one with characters invalid in a file name, is
        ' not inside.
        Try
            ' Trailing separators are trimmed before one is appended, so "C:\src" and "C:\src\"
            ' give the same base. GetFullPath also resolves ".." segments before the comparison.
            Dim w_base As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim w_target As String = Path.GetFullPath(target)
            ' The comparison ignores case, so "C:\SRC\a" is treated as inside "C:\src".
            Return w_target.StartsWith(w_base, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Grows the buffer by one entry per call and keeps messages in call order, which is the order
    ''' they appear in Err.txt.
    ''' </summary>
    Private Sub Addmsg(ByVal argStr1 As String)
        msgCnt = msgCnt + 1
        ReDim Preserve strMsg(msgCnt - 1)
        strMsg(msgCnt - 1) = argStr1
    End Sub


    Private Sub lblPLFolder_Click(sender As Object, e As EventArgs) Handles lblPLFolder.Click

    End Sub
End Class
