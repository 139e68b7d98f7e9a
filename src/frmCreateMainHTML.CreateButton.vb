' Handles two buttons on the form: one picks the output folder through a folder-browser dialog,
' and the other runs a seven-step batch that turns three Excel lists into per-language HTML pages.
' The batch first checks that the three input workbooks and the output folder exist, writes those
' paths to the settings file and locks the form. Each of three build steps fills the shared index
' document, which is saved under its own name in the common application-data folder. That saved
' index is then transformed with JA, EN and ZH stylesheets into pages in the output folder. A last
' step saves the instance index, and the Finally block closes Excel, writes an error list beside
' the first input file and unlocks the form.
Imports System.IO
Imports System.Xml

Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the folder browser on the folder already typed in, if there is one, and copies the
    ''' chosen path back only when the user confirms with OK; Cancel leaves the text box unchanged.
    ''' </summary>
    Private Sub btnGetOutFolder_Click(sender As Object, e As System.EventArgs) Handles btnGetOutFolder.Click
        Try
            Dim folder As DirectoryInfo

            If txtOutFolder.Text.Trim.Length > 0 Then
                ' A blank box skips seeding the dialog; text with invalid path characters makes
                ' the DirectoryInfo constructor throw, and the message box below reports that.
                folder = New DirectoryInfo(txtOutFolder.Text)
            Else
                folder = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "出力先ﾌｫﾙﾀﾞの設定"
                If folder IsNot Nothing Then
                    .SelectedPath = folder.FullName
                End If
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    txtOutFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole build on the UI thread, which is why each step sets the status label and
    ''' calls Refresh before its long work starts.
    ''' </summary>
    Private Sub btnCreateMainHTML_Click(sender As System.Object, e As System.EventArgs) Handles btnCreateMainHTML.Click
        ' Receives the result of each build step; only a return of 0 lets that step's index save
        ' and page generation run, and each later step overwrites it.
        Dim rCode As Integer

        Dim xslFile As String
        Dim xmlFile1 As String
        Dim xmlFile2 As String
        Dim mySeriesItems As SeriesItems

        ' Declared without a type, so it is an Object and every Excel call made through it is
        ' late-bound.
        Dim objApp
        Dim objBook As Microsoft.Office.Interop.Excel.Workbook
        Dim objSheet As Microsoft.Office.Interop.Excel.Worksheet

        Dim mAppPath As String
        Dim i, j As Integer
        Dim pcount As Long
        Dim scount As Integer
        ' Each of the four checks below returns before the Try, so a missing or blank path leaves
        ' the form unlocked and skips the Finally cleanup and the error-list file entirely.
        If Len(Trim(txtInFile.Text)) = 0 Then
            MessageBox.Show("機種一覧Excelﾌｧｲﾙが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtInFile.Focus()
            Exit Sub
        Else
            If System.IO.File.Exists(txtInFile.Text) = True Then
                m_InFile = txtInFile.Text
            Else
                MessageBox.Show("指定された機種一覧Excelﾌｧｲﾙは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtInFile.Focus()
                Exit Sub
            End If
        End If

        If Len(Trim(txtInFileOHM.Text)) = 0 Then
            MessageBox.Show("分解要領書一覧Excelﾌｧｲﾙが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtInFileOHM.Focus()
            Exit Sub
        Else
            If System.IO.File.Exists(txtInFileOHM.Text) = True Then
                m_InFileOHM = txtInFileOHM.Text
            Else
                MessageBox.Show("指定された分解要領書一覧Excelﾌｧｲﾙは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtInFileOHM.Focus()
                Exit Sub
            End If
        End If

        If Len(Trim(txtInFileMM.Text)) = 0 Then
            MessageBox.Show("整備ﾏﾆｭｱﾙ一覧Excelﾌｧｲﾙが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtInFileMM.Focus()
            Exit Sub
        Else
            If System.IO.File.Exists(txtInFileMM.Text) = True Then
                m_InFileMM = txtInFileMM.Text
            Else
                MessageBox.Show("指定された整備ﾏﾆｭｱﾙ一覧Excelﾌｧｲﾙは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtInFileMM.Focus()
                Exit Sub
            End If
        End If

        If Len(Trim(txtOutFolder.Text)) = 0 Then
            MessageBox.Show("出力先ﾌｫﾙﾀﾞが設定されていません。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtOutFolder.Focus()
            Exit Sub
        Else
            If System.IO.Directory.Exists(txtOutFolder.Text) = True Then
                m_OutFolder = txtOutFolder.Text
            Else
                MessageBox.Show("指定された出力先ﾌｫﾙﾀﾞは存在しません。確認してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtOutFolder.Focus()
                Exit Sub
            End If
        End If

        Try
            ' This common application-data folder holds the XSL stylesheets that are read and the
            ' intermediate index XML files that are written.
            mAppPath = System.Windows.Forms.Application.CommonAppDataPath

            m_InFile = Me.txtInFile.Text
            m_InFileOHM = Me.txtInFileOHM.Text
            m_InFileMM = Me.txtInFileMM.Text
            m_OutFolder = Me.txtOutFolder.Text

            ' The settings file receives trimmed paths, while the fields above keep the text
            ' exactly as typed.
            clsAftamaini.CREATEMAINHTMLINFILE = Trim(Me.txtInFile.Text)
            clsAftamaini.CREATEOHMMAINHTMLINFILE = Trim(Me.txtInFileOHM.Text)
            clsAftamaini.CREATEMMMAINHTMLINFILE = Trim(Me.txtInFileMM.Text)
            clsAftamaini.CREATEMAINHTMLOUTFOLDER = Trim(Me.txtOutFolder.Text)
            clsAftamaini.UpdateINIFile()

            ' Locks every input and button so the paths cannot change and the run cannot be
            ' started twice while it is in progress; the Finally block reverses this.
            Me.txtInFile.Enabled = False
            Me.txtInFileMM.Enabled = False
            Me.txtInFileOHM.Enabled = False
            Me.txtOutFolder.Enabled = False
            Me.btnCreateMainHTML.Enabled = False
            Me.btnEnd.Enabled = False
            Me.btnGetInFile.Enabled = False
            Me.btnGetInFileOHM.Enabled = False
            Me.btnGetOutFolder.Enabled = False
            Me.btnGetInFileMM.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' エラー処理用
            Errs.Length = 0
            ' With Length reset to 0, this leaves a single-element message array, so errors from
            ' an earlier run do not carry over.
            ReDim Errs.msg_Dat(Errs.Length)
            SetFErrs()


            ' --------------------------------------------------
            ' 機種一覧Excelﾌｧｲﾙの内容を取り込み、JalvotecMainINDEX.xmlの作成
            Me.ToolStripStatusLabel1.Text = "(1/7)JalvotecMainINDEX.xmlの作成中..."
            Me.Refresh()
            ' Step 1 reads the model-list workbook and builds mJalvotecMainIndex in memory.
            rCode = CreateMainHTML()

            If rCode = 0 Then

                ' Deleting first means the Save call below always creates a fresh index file
                ' rather than writing over an old one.
                If System.IO.File.Exists(mAppPath & "\JalvotecMainINDEX.xml") = True Then
                    System.IO.File.Delete(mAppPath & "\JalvotecMainINDEX.xml")
                End If
                mJalvotecMainIndex.Save(mAppPath & "\JalvotecMainINDEX.xml")

                ' Starts a separate Excel instance and opens the model-list workbook again,
                ' because GetSeriesItems reads the series for each category from its first
                ' worksheet.
                objApp = CreateObject("Excel.Application")
                objApp.Workbooks.Open(m_InFile)
                objBook = objApp.ActiveWorkbook
                objSheet = objBook.Worksheets(1)

                ' --------------------------------------------------
                ' MainHTMLﾌｧｲﾙの作成
                Me.ToolStripStatusLabel1.Text = "(2/7)MainHTMLﾌｧｲﾙの作成中..."
                Me.Refresh()

                For i = 0 To m_Categories.Length - 1
                    mySeriesItems = GetSeriesItems(m_Categories.Item(i), objSheet)
                    ' Integer division spreads 100 across the series, so 3 series give scount 33
                    ' and pcount 32. With no series, the division throws and control goes to the
                    ' Catch below.
                    scount = 100 \ mySeriesItems.Length
                    pcount = scount - 1

                    For j = 0 To mySeriesItems.Length - 1

                        ' Output names are the language prefix, the category, "_" and the series
                        ' ID, with spaces turned into underscores; for example, category "A B" and
                        ' series "X 1" give JA_A_B_X_1.html. Old pages are removed before the
                        ' transforms run.
                        If System.IO.File.Exists(m_OutFolder & "\JA_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html") Then
                            System.IO.File.Delete(m_OutFolder & "\JA_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html")
                        End If

                        If System.IO.File.Exists(m_OutFolder & "\EN_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html") Then
                            System.IO.File.Delete(m_OutFolder & "\EN_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html")
                        End If

                        If System.IO.File.Exists(m_OutFolder & "\ZH_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html") Then
                            System.IO.File.Delete(m_OutFolder & "\ZH_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html")
                        End If
                        xmlFile1 = mAppPath & "\JalvotecMainINDEX.xml"
                        xslFile = mAppPath & "\JA_" & "JALVOTECMain.xsl"
                        xmlFile2 = m_OutFolder & "\JA_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html"
                        ' Each series gets three pages from the same index file, one per language
                        ' stylesheet. All three calls receive the same category, series ID and
                        ' pcount.
                        LoadMSXSL4(xmlFile1, xslFile, xmlFile2, m_Categories.Item(i), mySeriesItems.SeriesID(j), pcount)

                        xmlFile1 = mAppPath & "\JalvotecMainINDEX.xml"
                        xslFile = mAppPath & "\EN_" & "JALVOTECMain.xsl"
                        xmlFile2 = m_OutFolder & "\EN_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html"
                        LoadMSXSL4(xmlFile1, xslFile, xmlFile2, m_Categories.Item(i), mySeriesItems.SeriesID(j), pcount)

                        xmlFile1 = mAppPath & "\JalvotecMainINDEX.xml"
                        xslFile = mAppPath & "\ZH_" & "JALVOTECMain.xsl"
                        xmlFile2 = m_OutFolder & "\ZH_" & Replace(m_Categories.Item(i), " ", "_") & "_" & Replace(mySeriesItems.SeriesID(j), " ", "_") & ".html"
                        LoadMSXSL4(xmlFile1, xslFile, xmlFile2, m_Categories.Item(i), mySeriesItems.SeriesID(j), pcount)

                    Next j

                Next i

                ' Turning alerts off stops Excel from asking about saving when the workbook
                ' closes, and Quit ends the instance started above.
                objApp.DisplayAlerts = False
                objBook.Close()
                objApp.Application.Quit()

                ' Clearing these references after a successful pass makes the null checks in the
                ' Finally block skip a second close.
                objBook = Nothing
                objApp = Nothing

            End If

            ' --------------------------------------------------
            ' 分解要領書MainINDEX.xmlの作成
            Me.ToolStripStatusLabel1.Text = "(3/7)分解要領書MainINDEX.xmlの作成中..."
            Me.Refresh()
            ' Step 3 runs whatever step 1 returned; its own return alone decides whether the
            ' disassembly-manual pages are built.
            rCode = CreateMainOHMHTML()

            ' 分解要領書MainHTMLﾌｧｲﾙの作成
            Me.ToolStripStatusLabel1.Text = "(4/7)分解要領書MainHTMLﾌｧｲﾙの作成中..."
            Me.Refresh()

            If rCode = 0 Then

                If System.IO.File.Exists(mAppPath & "\JalvotecOHMMainINDEX.xml") = True Then
                    System.IO.File.Delete(mAppPath & "\JalvotecOHMMainINDEX.xml")
                End If
                ' The same document field is saved under a second name, so this relies on
                ' CreateMainOHMHTML having rebuilt mJalvotecMainIndex.
                mJalvotecMainIndex.Save(mAppPath & "\JalvotecOHMMainINDEX.xml")

                ' This share is computed once for all categories, not once per category as for the
                ' series; for example, 4 categories give scount 25, pcount 24 and a second
                ' argument of 8 in the calls below.
                scount = 100 \ m_OHMCategories.Length
                pcount = scount - 1

                For i = 0 To m_OHMCategories.Length - 1
                    ' These page names have no series part, only the language prefix and the
                    ' category with spaces turned into underscores.
                    If System.IO.File.Exists(m_OutFolder & "\JA_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\JA_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html")
                    End If

                    If System.IO.File.Exists(m_OutFolder & "\EN_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\EN_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html")
                    End If

                    If System.IO.File.Exists(m_OutFolder & "\ZH_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\ZH_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html")
                    End If

                    xmlFile1 = mAppPath & "\JalvotecOHMMainINDEX.xml"
                    xslFile = mAppPath & "\JA_" & "KATOOHMMain.xsl"
                    xmlFile2 = m_OutFolder & "\JA_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html"
                    ' Each category yields three pages from the saved index, one per language
                    ' stylesheet.
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_OHMCategories.Item(i), m_OHMCategories.Length * 2, pcount)

                    xmlFile1 = mAppPath & "\JalvotecOHMMainINDEX.xml"
                    xslFile = mAppPath & "\EN_" & "KATOOHMMain.xsl"
                    xmlFile2 = m_OutFolder & "\EN_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html"
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_OHMCategories.Item(i), m_OHMCategories.Length * 2, pcount)

                    xmlFile1 = mAppPath & "\JalvotecOHMMainINDEX.xml"
                    xslFile = mAppPath & "\ZH_" & "KATOOHMMain.xsl"
                    xmlFile2 = m_OutFolder & "\ZH_" & Replace(m_OHMCategories.Item(i), " ", "_") & ".html"
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_OHMCategories.Item(i), m_OHMCategories.Length * 2, pcount)

                Next i

            End If

            ' --------------------------------------------------
            ' 整備マニュアルMainINDEX.xmlの作成
            Me.ToolStripStatusLabel1.Text = "(5/7)整備ﾏﾆｭｱﾙMainINDEX.xmlの作成中..."
            Me.Refresh()
            ' Step 5 builds the maintenance-manual index, again independently of the earlier
            ' return codes.
            rCode = CreateMainMMHTML()

            ' 整備マニュアルMainHTMLﾌｧｲﾙの作成
            Me.ToolStripStatusLabel1.Text = "(6/7)整備ﾏﾆｭｱﾙMainHTMLﾌｧｲﾙの作成中..."
            Me.Refresh()

            If rCode = 0 Then

                If System.IO.File.Exists(mAppPath & "\JalvotecMMMainINDEX.xml") = True Then
                    System.IO.File.Delete(mAppPath & "\JalvotecMMMainINDEX.xml")
                End If
                ' Same reliance as the OHM save: CreateMainMMHTML must have rebuilt
                ' mJalvotecMainIndex.
                mJalvotecMainIndex.Save(mAppPath & "\JalvotecMMMainINDEX.xml")

                ' With no maintenance-manual categories, this division throws and the Catch
                ' reports it.
                scount = 100 \ m_MMCategories.Length
                pcount = scount - 1

                For i = 0 To m_MMCategories.Length - 1
                    If System.IO.File.Exists(m_OutFolder & "\JA_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\JA_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html")
                    End If

                    If System.IO.File.Exists(m_OutFolder & "\EN_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\EN_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html")
                    End If

                    If System.IO.File.Exists(m_OutFolder & "\ZH_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html") Then
                        System.IO.File.Delete(m_OutFolder & "\ZH_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html")
                    End If

                    xmlFile1 = mAppPath & "\JalvotecMMMainINDEX.xml"
                    xslFile = mAppPath & "\JA_" & "KATOMMMain.xsl"
                    xmlFile2 = m_OutFolder & "\JA_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html"
                    ' Uses the same naming and argument pattern as the disassembly-manual pages,
                    ' with the maintenance-manual stylesheets.
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_MMCategories.Item(i), m_MMCategories.Length * 2, pcount)

                    xmlFile1 = mAppPath & "\JalvotecMMMainINDEX.xml"
                    xslFile = mAppPath & "\EN_" & "KATOMMMain.xsl"
                    xmlFile2 = m_OutFolder & "\EN_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html"
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_MMCategories.Item(i), m_MMCategories.Length * 2, pcount)

                    xmlFile1 = mAppPath & "\JalvotecMMMainINDEX.xml"
                    xslFile = mAppPath & "\ZH_" & "KATOMMMain.xsl"
                    xmlFile2 = m_OutFolder & "\ZH_" & Replace(m_MMCategories.Item(i), " ", "_") & ".html"
                    LoadMSXSL2(xmlFile1, xslFile, xmlFile2, m_MMCategories.Item(i), m_MMCategories.Length * 2, pcount)

                Next i

            End If

            Me.ToolStripStatusLabel1.Text = "(7/7)Instance@INDEX.xmlﾌｧｲﾙの保存中..."
            Me.Refresh()

            ' The instance index goes to the output folder rather than to application data. It is
            ' saved whenever no exception occurred, even if some build steps returned a nonzero
            ' code.
            If System.IO.File.Exists(m_OutFolder & "\Instance@INDEX.xml") = True Then
                System.IO.File.Delete(m_OutFolder & "\Instance@INDEX.xml")
            End If
            mInstanceIndex.Save(m_OutFolder & "\Instance@INDEX.xml")


            ' Adds an information entry when nothing was recorded, so the message list always has
            ' content to arrange.
            If Errs.Length = 0 Then
                AddMessage(Errs, "0", vbInformation, "エラーはありませんでした。処理を終了します。")
            End If

        Catch ex As Exception
            ' Any failure, including a division by zero or an Excel or file error, stops the
            ' remaining steps and is shown here; the Finally block below still runs.
            MessageBox.Show("ﾒｲﾝHTML作成処理で問題が発生しました。" & ex.Message, "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' After a failed step the workbook opened for the series is still open.
            If objApp IsNot Nothing Then objApp.DisplayAlerts = False
            ' On success, objBook and objApp were already set to Nothing, so these guards do
            ' nothing.
            If objBook IsNot Nothing Then objBook.Close()
            If objApp IsNot Nothing Then objApp.Application.Quit()
            Me.Cursor = Cursors.Default
            Me.ToolStripStatusLabel1.Text = ""
            Me.Refresh()

            ' This one-element buffer is passed to ArrangeMessage, and its lines are then written
            ' to Err.txt.
            Dim LArn(0) As String
            Dim wMsg As String

            SetEErrs()

            rCode = ArrangeMessage(Errs, FErrs, EErrs, LArn)

            ' 入力ﾌｧｲﾙのあるフォルダにエラーリストを作成
            If System.IO.File.Exists(Path.GetDirectoryName(m_InFile) & "\Err.txt") = True Then
                System.IO.File.Delete(Path.GetDirectoryName(m_InFile) & "\Err.txt")
            End If
            rCode = AddTextFile1(Path.GetDirectoryName(m_InFile) & "\Err.txt", LArn, wMsg)

            ' Re-enables what was locked before the run, even when a step threw, so the form is
            ' usable again.
            Me.txtInFile.Enabled = True
            Me.txtInFileMM.Enabled = True
            Me.txtInFileOHM.Enabled = True
            Me.txtOutFolder.Enabled = True
            Me.btnCreateMainHTML.Enabled = True
            Me.btnEnd.Enabled = True
            Me.btnGetInFile.Enabled = True
            Me.btnGetInFileOHM.Enabled = True
            Me.btnGetOutFolder.Enabled = True
            Me.btnGetInFileMM.Enabled = True
            ' This completion message also appears after the error message from the Catch, so it
            ' does not by itself mean the run succeeded.
            MessageBox.Show("ﾒｲﾝHTML作成処理終了しました。", "処理終了", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
