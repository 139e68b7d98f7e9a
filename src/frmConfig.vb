''' <summary>
''' Settings dialog for the mapping CSV file, the illustration folder, an ordered list of PDF
''' folders and an optional PDF save folder. Load calls clsAftamaini.LoadINIFile first and then
''' fills the controls from its properties. The browse buttons and list buttons change only the
''' controls. OK checks the input, writes the values back to clsAftamaini, rebuilds m_PDFFolders,
''' calls UpdateINIFile, copies two paths into basJalvotec and closes. btnEnd closes without saving
''' anything.
''' </summary>
Public Class frmConfig

    Private Sub btnSetMappingFile_Click(sender As Object, e As EventArgs) Handles btnSetMappingFile.Click
        Try
            Dim Fileinfo As System.IO.FileInfo

            ' Blank or whitespace-only text gives no start directory, because FileInfo rejects an
            ' empty path.
            If (txtMappingFile.Text.Trim.Length > 0) Then
                Fileinfo = New System.IO.FileInfo(txtMappingFile.Text)
            Else
                Fileinfo = Nothing
            End If

            With OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True
                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If (Not Fileinfo Is Nothing) Then
                    ' FileInfo does not check that the file exists, so a stale path still opens
                    ' the dialog in that file's folder.
                    .InitialDirectory = Fileinfo.DirectoryName
                End If
                ' Clearing FileName stops a previous choice from being preselected.
                .FileName = ""
                .Title = "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙの設定"
                .Filter = "カンマ区切り(*.CSV)|*.csv|すべてのﾌｧｲﾙ (*.*)|*.*"
                ' FilterIndex is 1-based, so this selects the CSV filter.
                .FilterIndex = 1

                ' The text box changes only on OK, so Cancel keeps the old path.
                If .ShowDialog() = DialogResult.OK Then
                    txtMappingFile.Text = .FileName
                End If
            End With
        Catch ex As Exception
            ' An exception, such as one from invalid path text, is shown as a message and leaves
            ' the text box unchanged.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching clsAftamaini or the INI file, so all edits are discarded.
    ''' </summary>
    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    Private Sub btnSetIllustFolder_Click(sender As Object, e As EventArgs) Handles btnSetIllustFolder.Click
        Try
            Dim Dirinfo As System.IO.DirectoryInfo

            If (txtIllustFolder.Text.Trim.Length > 0) Then
                Dirinfo = New System.IO.DirectoryInfo(txtIllustFolder.Text)
            Else
                Dirinfo = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "ｲﾗｽﾄﾌｫﾙﾀﾞの設定"
                If (Not Dirinfo Is Nothing) Then
                    ' FullName resolves relative text against the current directory, so the dialog
                    ' is always given an absolute path.
                    .SelectedPath = Dirinfo.FullName
                End If

                If .ShowDialog() = DialogResult.OK Then
                    txtIllustFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub

    Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim arg() As String
        Dim icnt As Integer

        ' Must run before the properties below are read, because it fills them.
        clsAftamaini.LoadINIFile()

        txtMappingFile.Text = clsAftamaini.MAPPINGFILE
        txtIllustFolder.Text = clsAftamaini.ILLUSTFOLDER

        ' PDFFOLDER holds the list joined by ';'. For example, "C:\A;;C:\B;" splits into four
        ' elements, and the empty ones are skipped, so the list gets C:\A and C:\B.
        arg = Split(clsAftamaini.PDFFOLDER, ";")
        For icnt = 0 To UBound(arg)
            If (arg(icnt) <> "") Then
                lstPDFFolder.Items.Add(arg(icnt))
            End If
        Next

        ' Up and Down are enabled only when the list has entries.
        If lstPDFFolder.Items.Count > 0 Then
            btnUpList.Enabled = True
            btnDownList.Enabled = True
        Else
            btnUpList.Enabled = False
            btnDownList.Enabled = False
        End If

        txtPDFFolder.Text = clsAftamaini.PDFFOLDER2
        ' Only the exact value "Y" turns the option on. Any other value, including empty, hides
        ' the save-folder controls.
        If (clsAftamaini.CHKPDF = "Y") Then
            chkPDF.Checked = True
            lblPDF.Visible = True
            btnSetPDFFolder.Visible = True
            txtPDFFolder.Visible = True
        Else
            chkPDF.Checked = False
            lblPDF.Visible = False
            btnSetPDFFolder.Visible = False
            txtPDFFolder.Visible = False
        End If

    End Sub

    Private Sub btnRemovePDFFolder_Click(sender As Object, e As EventArgs) Handles btnRemovePDFFolder.Click
        ' Does nothing when no entry is selected. Up and Down are disabled once the list becomes
        ' empty.
        If lstPDFFolder.SelectedIndex <> -1 Then
            lstPDFFolder.Items.RemoveAt(lstPDFFolder.SelectedIndex)

            If lstPDFFolder.Items.Count = 0 Then
                btnUpList.Enabled = False
                btnDownList.Enabled = False
            End If
        End If

    End Sub

    Private Sub btnUpList_Click(sender As Object, e As EventArgs) Handles btnUpList.Click
        Dim sValue As String

        With lstPDFFolder
            If .SelectedIndex <> -1 Then
                If .Items.Count > 1 Then
                    ' Swaps the entry with the one above and then moves the selection, so the same
                    ' folder stays selected for repeated clicks. For example, [A,B,C] with C
                    ' selected becomes [A,C,B] with index 1 selected.
                    If (.SelectedIndex > 0) Then
                        sValue = .Items(.SelectedIndex - 1)
                        .Items(.SelectedIndex - 1) = .Items(.SelectedIndex)
                        .Items(.SelectedIndex) = sValue
                        .SelectedIndex = .SelectedIndex - 1
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub btnDownList_Click(sender As Object, e As EventArgs) Handles btnDownList.Click
        Dim sValue As String

        With lstPDFFolder
            If .SelectedIndex <> -1 Then
                If .Items.Count > 1 Then
                    ' Mirrors the Up button. The last entry cannot move further down.
                    If (.SelectedIndex < (.Items.Count - 1)) Then
                        sValue = .Items(.SelectedIndex + 1)
                        .Items(.SelectedIndex + 1) = .Items(.SelectedIndex)
                        .Items(.SelectedIndex) = sValue
                        .SelectedIndex = .SelectedIndex + 1
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub btnAddPDFFolder_Click(sender As Object, e As EventArgs) Handles btnAddPDFFolder.Click
        Dim Dirinfo As System.IO.DirectoryInfo

        ' Starts browsing from the selected entry, if there is one.
        If lstPDFFolder.SelectedItems.Count > 0 Then
            Dirinfo = New System.IO.DirectoryInfo(lstPDFFolder.SelectedItem)
        Else
            Dirinfo = Nothing
        End If

        With FolderBrowserDialog1
            .Description = "分解要領書PDFﾌｧｲﾙ用ﾌｫﾙﾀﾞの設定"
            If (Not Dirinfo Is Nothing) Then
                .SelectedPath = Dirinfo.FullName
            End If

            If .ShowDialog() = DialogResult.OK Then
                lstPDFFolder.Items.Add(.SelectedPath)
                If lstPDFFolder.Items.Count > 0 Then
                    btnUpList.Enabled = True
                    btnDownList.Enabled = True
                    btnRemovePDFFolder.Enabled = True
                    ' Selects the new last entry so it can be moved up straight away.
                    lstPDFFolder.SelectedIndex = lstPDFFolder.Items.Count - 1
                End If
            End If
        End With
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim icnt As Integer
        Dim sValue As String

        ' Returning here leaves the dialog open and changes no setting, so the user can pick a
        ' folder and press OK again.
        If chkPDF.Checked = True And txtPDFFolder.Text.Trim = "" Then
            MessageBox.Show("PDFﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。設定してください。", "ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        clsAftamaini.MAPPINGFILE = txtMappingFile.Text.Trim
        clsAftamaini.ILLUSTFOLDER = txtIllustFolder.Text.Trim

        'ﾌｫﾙﾀﾞﾘｽﾄを１つにする
        m_PDFFolders.Length = 0
        For icnt = 0 To lstPDFFolder.Items.Count - 1
            If icnt = 0 Then
                sValue = lstPDFFolder.Items(icnt)
            Else
                ' For example, [A,B,C] gives "A;B;C", which Load splits back into the same list.
                sValue &= ";" & lstPDFFolder.Items(icnt)
            End If
            ' ReDim Preserve grows the array by one and keeps the earlier entries, so
            ' Folders(Length) is the new last slot.
            ReDim Preserve m_PDFFolders.Folders(m_PDFFolders.Length)
            m_PDFFolders.Folders(m_PDFFolders.Length).FolderName = lstPDFFolder.Items(icnt)
            m_PDFFolders.Length = m_PDFFolders.Length + 1
        Next
        clsAftamaini.PDFFOLDER = sValue

        If chkPDF.Checked = True Then
            ' Stored as "Y" or "N" to match the test in Load.
            clsAftamaini.CHKPDF = "Y"
        Else
            clsAftamaini.CHKPDF = "N"
        End If
        clsAftamaini.PDFFOLDER2 = txtPDFFolder.Text.Trim

        ' Runs only after every property is assigned, so the INI file receives the complete set.
        clsAftamaini.UpdateINIFile()

        '設定内容の反映
        basJalvotec.m_MappingFile = txtMappingFile.Text
        basJalvotec.m_illustFolder = txtIllustFolder.Text

        Me.Close()
    End Sub

    Private Sub chkPDF_CheckedChanged(sender As Object, e As EventArgs) Handles chkPDF.CheckedChanged
        ' Shows the save-folder controls only while the box is checked, the same states that Load
        ' sets. Assigning the current value does not raise this event again.
        If chkPDF.Checked Then
            chkPDF.Checked = True
            lblPDF.Visible = True
            btnSetPDFFolder.Visible = True
            txtPDFFolder.Visible = True
        Else
            chkPDF.Checked = False
            lblPDF.Visible = False
            btnSetPDFFolder.Visible = False
            txtPDFFolder.Visible = False
        End If
    End Sub

    Private Sub btnSetPDFFolder_Click(sender As Object, e As EventArgs) Handles btnSetPDFFolder.Click
        Try
            Dim Dirinfo As System.IO.DirectoryInfo

            ' When chkPDF is checked, OK requires this text box to be filled.
            If (txtPDFFolder.Text.Trim.Length > 0) Then
                Dirinfo = New System.IO.DirectoryInfo(txtPDFFolder.Text)
            Else
                Dirinfo = Nothing
            End If

            With FolderBrowserDialog1
                .Description = "ｲﾗｽﾄﾌｫﾙﾀﾞの設定"
                If (Not Dirinfo Is Nothing) Then
                    .SelectedPath = Dirinfo.FullName
                End If

                If .ShowDialog() = DialogResult.OK Then
                    txtPDFFolder.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception
            ' Errors are reported in a message box and leave the text box unchanged.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
End Class
