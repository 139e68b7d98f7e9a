Imports System.IO
Imports System.Xml
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first: every WithEvents control field below stays Nothing until
    ''' it assigns them, and the Load handler writes to those text boxes and the status label.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit Dispose, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                ' InitializeComponent in this class never assigns components, so this branch is
                ' skipped and only the base form disposal below does any work.
                components.Dispose()
            End If
        Finally
            ' Finally makes sure the base form is disposed even if component disposal throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnCreateMainHTML = New System.Windows.Forms.Button()
        Me.btnGetOutFolder = New System.Windows.Forms.Button()
        Me.btnGetInFile = New System.Windows.Forms.Button()
        Me.lblOutFolder = New System.Windows.Forms.Label()
        Me.lblInFile = New System.Windows.Forms.Label()
        Me.txtOutFolder = New System.Windows.Forms.TextBox()
        Me.txtInFile = New System.Windows.Forms.TextBox()
        Me.btnGetInFileOHM = New System.Windows.Forms.Button()
        Me.lblInFileOHM = New System.Windows.Forms.Label()
        Me.txtInFileOHM = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnGetInFileMM = New System.Windows.Forms.Button()
        Me.lblInFileMM = New System.Windows.Forms.Label()
        Me.txtInFileMM = New System.Windows.Forms.TextBox()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(620, 170)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 9
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnCreateMainHTML
        '
        Me.btnCreateMainHTML.Location = New System.Drawing.Point(532, 170)
        Me.btnCreateMainHTML.Name = "btnCreateMainHTML"
        Me.btnCreateMainHTML.Size = New System.Drawing.Size(76, 35)
        Me.btnCreateMainHTML.TabIndex = 8
        Me.btnCreateMainHTML.Text = "実行"
        Me.btnCreateMainHTML.UseVisualStyleBackColor = True
        '
        'btnGetOutFolder
        '
        Me.btnGetOutFolder.Location = New System.Drawing.Point(636, 131)
        Me.btnGetOutFolder.Name = "btnGetOutFolder"
        Me.btnGetOutFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnGetOutFolder.TabIndex = 7
        Me.btnGetOutFolder.Text = "参照"
        Me.btnGetOutFolder.UseVisualStyleBackColor = True
        '
        'btnGetInFile
        '
        Me.btnGetInFile.Location = New System.Drawing.Point(636, 26)
        Me.btnGetInFile.Name = "btnGetInFile"
        Me.btnGetInFile.Size = New System.Drawing.Size(60, 21)
        Me.btnGetInFile.TabIndex = 1
        Me.btnGetInFile.Text = "参照"
        Me.btnGetInFile.UseVisualStyleBackColor = True
        '
        'lblOutFolder
        '
        Me.lblOutFolder.AutoSize = True
        Me.lblOutFolder.Location = New System.Drawing.Point(25, 134)
        Me.lblOutFolder.Name = "lblOutFolder"
        Me.lblOutFolder.Size = New System.Drawing.Size(71, 12)
        Me.lblOutFolder.TabIndex = 27
        Me.lblOutFolder.Text = "出力先ﾌｫﾙﾀﾞ"
        '
        'lblInFile
        '
        Me.lblInFile.AutoSize = True
        Me.lblInFile.Location = New System.Drawing.Point(25, 29)
        Me.lblInFile.Name = "lblInFile"
        Me.lblInFile.Size = New System.Drawing.Size(109, 12)
        Me.lblInFile.TabIndex = 26
        Me.lblInFile.Text = "機種一覧Excelﾌｧｲﾙ"
        '
        'txtOutFolder
        '
        Me.txtOutFolder.Location = New System.Drawing.Point(189, 132)
        Me.txtOutFolder.Name = "txtOutFolder"
        Me.txtOutFolder.Size = New System.Drawing.Size(436, 19)
        Me.txtOutFolder.TabIndex = 6
        '
        'txtInFile
        '
        Me.txtInFile.Location = New System.Drawing.Point(189, 26)
        Me.txtInFile.Name = "txtInFile"
        Me.txtInFile.Size = New System.Drawing.Size(436, 19)
        Me.txtInFile.TabIndex = 0
        '
        'btnGetInFileOHM
        '
        Me.btnGetInFileOHM.Location = New System.Drawing.Point(636, 63)
        Me.btnGetInFileOHM.Name = "btnGetInFileOHM"
        Me.btnGetInFileOHM.Size = New System.Drawing.Size(60, 21)
        Me.btnGetInFileOHM.TabIndex = 3
        Me.btnGetInFileOHM.Text = "参照"
        Me.btnGetInFileOHM.UseVisualStyleBackColor = True
        '
        'lblInFileOHM
        '
        Me.lblInFileOHM.AutoSize = True
        Me.lblInFileOHM.Location = New System.Drawing.Point(25, 66)
        Me.lblInFileOHM.Name = "lblInFileOHM"
        Me.lblInFileOHM.Size = New System.Drawing.Size(145, 12)
        Me.lblInFileOHM.TabIndex = 30
        Me.lblInFileOHM.Text = "分解要領書一覧Excelﾌｧｲﾙ"
        '
        'txtInFileOHM
        '
        Me.txtInFileOHM.Location = New System.Drawing.Point(189, 63)
        Me.txtInFileOHM.Name = "txtInFileOHM"
        Me.txtInFileOHM.Size = New System.Drawing.Size(436, 19)
        Me.txtInFileOHM.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 218)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(724, 22)
        Me.StatusStrip1.TabIndex = 31
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnGetInFileMM
        '
        Me.btnGetInFileMM.Location = New System.Drawing.Point(636, 99)
        Me.btnGetInFileMM.Name = "btnGetInFileMM"
        Me.btnGetInFileMM.Size = New System.Drawing.Size(60, 21)
        Me.btnGetInFileMM.TabIndex = 5
        Me.btnGetInFileMM.Text = "参照"
        Me.btnGetInFileMM.UseVisualStyleBackColor = True
        '
        'lblInFileMM
        '
        Me.lblInFileMM.AutoSize = True
        Me.lblInFileMM.Location = New System.Drawing.Point(25, 102)
        Me.lblInFileMM.Name = "lblInFileMM"
        Me.lblInFileMM.Size = New System.Drawing.Size(144, 12)
        Me.lblInFileMM.TabIndex = 34
        Me.lblInFileMM.Text = "整備ﾏﾆｭｱﾙ一覧Excelﾌｧｲﾙ"
        '
        'txtInFileMM
        '
        Me.txtInFileMM.Location = New System.Drawing.Point(189, 99)
        Me.txtInFileMM.Name = "txtInFileMM"
        Me.txtInFileMM.Size = New System.Drawing.Size(436, 19)
        Me.txtInFileMM.TabIndex = 4
        '
        'frmCreateMainHTML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 240)
        Me.Controls.Add(Me.btnGetInFileMM)
        Me.Controls.Add(Me.lblInFileMM)
        Me.Controls.Add(Me.txtInFileMM)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnGetInFileOHM)
        Me.Controls.Add(Me.lblInFileOHM)
        Me.Controls.Add(Me.txtInFileOHM)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnCreateMainHTML)
        Me.Controls.Add(Me.btnGetOutFolder)
        Me.Controls.Add(Me.btnGetInFile)
        Me.Controls.Add(Me.lblOutFolder)
        Me.Controls.Add(Me.lblInFile)
        Me.Controls.Add(Me.txtOutFolder)
        Me.Controls.Add(Me.txtInFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCreateMainHTML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ﾒｲﾝHTML作成処理"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses further down attach the Click and Load handlers;
    ''' assigning a new object to one of these fields moves its handlers to that new object.
    ''' </summary>
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnCreateMainHTML As System.Windows.Forms.Button
    Friend WithEvents btnGetOutFolder As System.Windows.Forms.Button
    Friend WithEvents btnGetInFile As System.Windows.Forms.Button
    Friend WithEvents lblOutFolder As System.Windows.Forms.Label
    Friend WithEvents lblInFile As System.Windows.Forms.Label
    Friend WithEvents txtOutFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtInFile As System.Windows.Forms.TextBox
    Friend WithEvents btnGetInFileOHM As System.Windows.Forms.Button
    Friend WithEvents lblInFileOHM As System.Windows.Forms.Label
    Friend WithEvents txtInFileOHM As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' One dialog instance serves all three browse handlers, so a property a handler does not reset
    ''' keeps the value the previous browse left, such as InitialDirectory when a text box is blank.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnGetInFileMM As System.Windows.Forms.Button
    Friend WithEvents lblInFileMM As System.Windows.Forms.Label
    Friend WithEvents txtInFileMM As System.Windows.Forms.TextBox

#Region "宣言部 Option,Imports,クラス変数,定数宣言..."
    '   クラス変数
    Private m_InFile As String  'Excel機種一覧ファイルパス
    Private m_InFileOHM As String  'Excel機種一覧ファイルパス(分解要領書一覧)
    Private m_InFileMM As String  'Excel機種一覧ファイルパス(整備ﾏﾆｭｱﾙ)
    Private m_OutFolder As String  'メインHTML格納フォルダパス
    Private mInstanceIndex As XmlDocument
    Private mJalvotecMainIndex As XmlDocument  '前説のデータを格納するため

    Private m_Categories As basJalvotec.Items  '先頭から機種項目群150/150まで
    Private m_OHMCategories As basJalvotec.Items  '先頭から機種項目群150/150まで(分解要領書一覧)
    Private m_MMCategories As basJalvotec.Items  '先頭から機種項目群150/150まで(整備ﾏﾆｭｱﾙ)
    ''' <summary>
    ''' VB bounds are inclusive, so FErrs holds six lines (0 to 5) and EErrs holds four (0 to 3).
    ''' </summary>
    Private FErrs(5) As String  'ｱﾌﾟﾘ実行エラーログの開始処理内容格納配列
    Private EErrs(3) As String  'ｱﾌﾟﾘ実行エラーログの終了処理内容格納配列
#End Region

#Region "イベントプロセス部"
    '   初期処理
    Private Sub SetFErrs()
        ' These lines read the m_ fields, not the text boxes. A path typed or browsed after Load
        ' must be copied into the fields before this runs. Date and time are formatted with the
        ' current culture.
        FErrs(0) = "-------< ﾒｲﾝHTML作成処理開始 >-------" & CStr(Today) & Space(1) & CStr(TimeOfDay)
        ' Before Load runs these fields are Nothing, and VB treats Nothing as an empty string in
        ' concatenation, so the line becomes just the label text with no path.
        FErrs(1) = "機種一覧Excelファイル：" & m_InFile
        FErrs(2) = "分解要領書一覧Excelファイル：" & m_InFileOHM
        FErrs(3) = "整備ﾏﾆｭｱﾙExcelファイル：" & m_InFileMM
        FErrs(4) = "出力先フォルダ：" & m_OutFolder
        FErrs(5) = "-------------------------------------------------------------"
    End Sub
    '   終了処理
    Private Sub SetEErrs()
        EErrs(0) = "-------------------------------------------------------------"
        ' Today and TimeOfDay are read separately, so a call made just as midnight passes can pair
        ' one day's date with the next day's time.
        EErrs(1) = "-------< ﾒｲﾝHTML作成処理終了 >-------" & CStr(Today) & Space(1) & CStr(TimeOfDay)
        ' These entries are single spaces rather than empty strings.
        EErrs(2) = " "
        EErrs(3) = " "
    End Sub
#End Region

#Region "  フォームのイベント:Load"
    ''' <summary>
    ''' The fields are filled first and the text boxes are copied from them, so at startup each box
    ''' shows exactly the value its field holds.
    ''' </summary>
    Private Sub frmCreateMainHTML_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '   INIﾌｧｲﾙ読込
        basCommon.clsAftamaini.LoadINIFile()
        m_InFile = basCommon.clsAftamaini.CREATEMAINHTMLINFILE
        m_InFileOHM = basCommon.clsAftamaini.CREATEOHMMAINHTMLINFILE
        m_InFileMM = basCommon.clsAftamaini.CREATEMMMAINHTMLINFILE
        m_OutFolder = basCommon.clsAftamaini.CREATEMAINHTMLOUTFOLDER
        txtInFile.Text = m_InFile
        txtInFileOHM.Text = m_InFileOHM
        txtInFileMM.Text = m_InFileMM
        txtOutFolder.Text = m_OutFolder
        ' Clears the designer placeholder text so the status bar starts empty.
        ToolStripStatusLabel1.Text = ""
        Me.Refresh()
    End Sub
#End Region

#Region "ボタン:btnEnd_Click  [終了]"
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        ' If the form was opened with ShowDialog, Close only hides it and sets DialogResult to
        ' Cancel, and the caller still owns disposal; if it was opened with Show, Close also
        ' disposes it.
        Me.Close()
    End Sub
#End Region

#Region "ボタン:btnGetInFile_Click  [参照..]"
    ''' <summary>
    ''' The current box text is used only to choose the folder the dialog opens in, and a successful
    ''' pick is written back to txtInFile only, not to m_InFile.
    ''' </summary>
    Private Sub btnGetInFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInFile.Click
        Try
            Dim l_FilInfo As FileInfo
            ' A blank or whitespace-only path skips FileInfo, so the dialog opens in whatever
            ' InitialDirectory it last had. FileInfo does not need the file to exist, but a path
            ' with invalid characters throws and ends in the Catch below.
            If txtInFile.Text.Trim.Length > 0 Then
                ' DirectoryName gives the containing folder, so "C:\data\list.xls" opens the
                ' dialog in "C:\data"; a bare "list.xls" resolves against the process current
                ' directory.
                l_FilInfo = New FileInfo(txtInFile.Text)
            Else
                l_FilInfo = Nothing
            End If
            With OpenFileDialog1
                ' With CheckFileExists set, the dialog will not return OK for a name that does not
                ' exist, so the path copied to the box pointed at an existing file when it was
                ' chosen.
                .CheckFileExists = True
                .CheckPathExists = True
                ' Puts the process current directory back after the dialog closes, so browsing
                ' does not change how relative paths resolve elsewhere.
                .RestoreDirectory = True
                ' Only the check box's initial state is set; this handler never reads
                ' ReadOnlyChecked back, so ticking or clearing it does not change the path that is
                ' returned.
                .ReadOnlyChecked = True
                ' Shows the read-only check box, and ReadOnlyChecked above ticks it by default.
                .ShowReadOnly = True
                If l_FilInfo IsNot Nothing Then
                    .InitialDirectory = l_FilInfo.DirectoryName
                End If
                ' The dialog is shared by all three browse buttons and the designer gives it the
                ' name "OpenFileDialog1", so the name is cleared each time to stop a stale name
                ' appearing.
                .FileName = ""
                .Title = "機種一覧Excelﾌｧｲﾙを開く"
                ' Filter is label|pattern pairs, here two, so FilterIndex may be 1 or 2; a string
                ' with an unpaired segment makes this setter throw ArgumentException, which the
                ' Catch turns into a message box.
                .Filter = "Excelﾌｧｲﾙ(*.XLS)|*.xls|すべてのﾌｧｲﾙ (*.*)|*.*"
                ' FilterIndex is 1-based, so 1 selects the *.xls entry. That entry does not match
                ' .xlsx, which needs the all-files entry.
                .FilterIndex = 1
                ' The text box changes only on OK, so Cancel keeps the previous path.
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' FileName holds the full path of the chosen file, so the box receives an
                    ' absolute path even if it held a relative one before.
                    txtInFile.Text = .FileName
                End If
            End With
        Catch ex As Exception
            ' Every failure ends here as a message box and is never rethrown to the caller.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
#End Region
#Region "ボタン:btnGetInFileOHM_Click  [参照..]"
    '   分解要領書一覧ファイル ﾌｧｲﾙ選択サブリーチン
    Private Sub btnGetInFileOHM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles btnGetInFileOHM.Click
        ' This follows the same steps as btnGetInFile_Click, using the disassembly procedure list
        ' box.
        Try
            Dim l_FilInfo As FileInfo
            ' Trim is used only for the emptiness test; the untrimmed text is what FileInfo
            ' receives.
            If txtInFileOHM.Text.Trim.Length > 0 Then
                l_FilInfo = New FileInfo(txtInFileOHM.Text)
            Else
                l_FilInfo = Nothing
            End If
            With OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True
                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If l_FilInfo IsNot Nothing Then
                    ' When txtInFileOHM is blank this line is skipped, so the dialog opens in the
                    ' folder left by whichever browse button ran last.
                    .InitialDirectory = l_FilInfo.DirectoryName
                End If
                .FileName = ""
                .Title = "分解要領書一覧Excelﾌｧｲﾙを開く"
                .Filter = "Excelﾌｧｲﾙ(*.XLS)|*.xls|すべてのﾌｧｲﾙ (*.*)|*.*"
                .FilterIndex = 1
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' As with the model list, only the text box changes here; m_InFileOHM keeps
                    ' the value it had after Load.
                    txtInFileOHM.Text = .FileName
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
#End Region

#Region "ボタン:btnGetInFileMM_Click  [参照..]"
    ''' <summary>
    ''' Same steps as the other two browse handlers, writing the result into txtInFileMM only.
    ''' </summary>
    Private Sub btnGetInFileMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnGetInFileMM.Click
        ' This follows the same steps as btnGetInFile_Click, using the maintenance manual list
        ' box.
        Try
            Dim l_FilInfo As FileInfo
            If txtInFileMM.Text.Trim.Length > 0 Then
                l_FilInfo = New FileInfo(txtInFileMM.Text)
            Else
                l_FilInfo = Nothing
            End If
            With OpenFileDialog1
                .CheckFileExists = True
                .CheckPathExists = True
                .RestoreDirectory = True
                .ReadOnlyChecked = True
                .ShowReadOnly = True
                If l_FilInfo IsNot Nothing Then
                    ' When txtInFileMM is blank this line is skipped, so the dialog opens in the
                    ' folder left by whichever browse button ran last.
                    .InitialDirectory = l_FilInfo.DirectoryName
                End If
                .FileName = ""
                .Title = "整備ﾏﾆｭｱﾙ一覧Excelﾌｧｲﾙを開く"
                .Filter = "Excelﾌｧｲﾙ(*.XLS)|*.xls|すべてのﾌｧｲﾙ (*.*)|*.*"
                .FilterIndex = 1
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' Only the text box changes here; m_InFileMM keeps the value it had after
                    ' Load.
                    txtInFileMM.Text = .FileName
                End If
            End With
        Catch ex As Exception
            ' The handler returns normally after the message box, so the form stays open and all
            ' three path boxes keep their current text.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try
    End Sub
#End Region

End Class
