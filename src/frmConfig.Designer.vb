<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Me.txtMappingFile = New System.Windows.Forms.TextBox()
        Me.txtIllustFolder = New System.Windows.Forms.TextBox()
        Me.lstPDFFolder = New System.Windows.Forms.ListBox()
        Me.btnSetMappingFile = New System.Windows.Forms.Button()
        Me.btnSetIllustFolder = New System.Windows.Forms.Button()
        Me.btnAddPDFFolder = New System.Windows.Forms.Button()
        Me.btnRemovePDFFolder = New System.Windows.Forms.Button()
        Me.btnUpList = New System.Windows.Forms.Button()
        Me.btnDownList = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.lblMappingFile = New System.Windows.Forms.Label()
        Me.lblIllustFolder = New System.Windows.Forms.Label()
        Me.lblPDFFolder = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblPDF = New System.Windows.Forms.Label()
        Me.btnSetPDFFolder = New System.Windows.Forms.Button()
        Me.txtPDFFolder = New System.Windows.Forms.TextBox()
        Me.chkPDF = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtMappingFile
        '
        Me.txtMappingFile.Location = New System.Drawing.Point(21, 34)
        Me.txtMappingFile.Name = "txtMappingFile"
        Me.txtMappingFile.Size = New System.Drawing.Size(464, 19)
        Me.txtMappingFile.TabIndex = 0
        '
        'txtIllustFolder
        '
        Me.txtIllustFolder.Location = New System.Drawing.Point(21, 88)
        Me.txtIllustFolder.Name = "txtIllustFolder"
        Me.txtIllustFolder.Size = New System.Drawing.Size(464, 19)
        Me.txtIllustFolder.TabIndex = 2
        '
        'lstPDFFolder
        '
        Me.lstPDFFolder.FormattingEnabled = True
        Me.lstPDFFolder.ItemHeight = 12
        Me.lstPDFFolder.Location = New System.Drawing.Point(21, 223)
        Me.lstPDFFolder.Name = "lstPDFFolder"
        Me.lstPDFFolder.Size = New System.Drawing.Size(464, 88)
        Me.lstPDFFolder.TabIndex = 7
        '
        'btnSetMappingFile
        '
        Me.btnSetMappingFile.Location = New System.Drawing.Point(497, 32)
        Me.btnSetMappingFile.Name = "btnSetMappingFile"
        Me.btnSetMappingFile.Size = New System.Drawing.Size(76, 22)
        Me.btnSetMappingFile.TabIndex = 1
        Me.btnSetMappingFile.Text = "参照"
        Me.btnSetMappingFile.UseVisualStyleBackColor = True
        '
        'btnSetIllustFolder
        '
        Me.btnSetIllustFolder.Location = New System.Drawing.Point(497, 86)
        Me.btnSetIllustFolder.Name = "btnSetIllustFolder"
        Me.btnSetIllustFolder.Size = New System.Drawing.Size(76, 22)
        Me.btnSetIllustFolder.TabIndex = 3
        Me.btnSetIllustFolder.Text = "参照"
        Me.btnSetIllustFolder.UseVisualStyleBackColor = True
        '
        'btnAddPDFFolder
        '
        Me.btnAddPDFFolder.Location = New System.Drawing.Point(497, 223)
        Me.btnAddPDFFolder.Name = "btnAddPDFFolder"
        Me.btnAddPDFFolder.Size = New System.Drawing.Size(76, 22)
        Me.btnAddPDFFolder.TabIndex = 8
        Me.btnAddPDFFolder.Text = "追加"
        Me.btnAddPDFFolder.UseVisualStyleBackColor = True
        '
        'btnRemovePDFFolder
        '
        Me.btnRemovePDFFolder.Location = New System.Drawing.Point(497, 277)
        Me.btnRemovePDFFolder.Name = "btnRemovePDFFolder"
        Me.btnRemovePDFFolder.Size = New System.Drawing.Size(76, 22)
        Me.btnRemovePDFFolder.TabIndex = 11
        Me.btnRemovePDFFolder.Text = "削除"
        Me.btnRemovePDFFolder.UseVisualStyleBackColor = True
        '
        'btnUpList
        '
        Me.btnUpList.Location = New System.Drawing.Point(497, 249)
        Me.btnUpList.Name = "btnUpList"
        Me.btnUpList.Size = New System.Drawing.Size(35, 22)
        Me.btnUpList.TabIndex = 9
        Me.btnUpList.Text = "↑"
        Me.btnUpList.UseVisualStyleBackColor = True
        '
        'btnDownList
        '
        Me.btnDownList.Location = New System.Drawing.Point(538, 249)
        Me.btnDownList.Name = "btnDownList"
        Me.btnDownList.Size = New System.Drawing.Size(35, 22)
        Me.btnDownList.TabIndex = 10
        Me.btnDownList.Text = "↓"
        Me.btnDownList.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(409, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 35)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(497, 328)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 13
        Me.btnEnd.Text = "ｷｬﾝｾﾙ"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'lblMappingFile
        '
        Me.lblMappingFile.AutoSize = True
        Me.lblMappingFile.Location = New System.Drawing.Point(19, 19)
        Me.lblMappingFile.Name = "lblMappingFile"
        Me.lblMappingFile.Size = New System.Drawing.Size(153, 12)
        Me.lblMappingFile.TabIndex = 11
        Me.lblMappingFile.Text = "組立番号・ｲﾗｽﾄﾏｯﾋﾟﾝｸﾞﾌｧｲﾙ"
        '
        'lblIllustFolder
        '
        Me.lblIllustFolder.AutoSize = True
        Me.lblIllustFolder.Location = New System.Drawing.Point(19, 73)
        Me.lblIllustFolder.Name = "lblIllustFolder"
        Me.lblIllustFolder.Size = New System.Drawing.Size(63, 12)
        Me.lblIllustFolder.TabIndex = 12
        Me.lblIllustFolder.Text = "ｲﾗｽﾄﾌｫﾙﾀﾞ"
        '
        'lblPDFFolder
        '
        Me.lblPDFFolder.AutoSize = True
        Me.lblPDFFolder.Location = New System.Drawing.Point(19, 208)
        Me.lblPDFFolder.Name = "lblPDFFolder"
        Me.lblPDFFolder.Size = New System.Drawing.Size(181, 12)
        Me.lblPDFFolder.TabIndex = 13
        Me.lblPDFFolder.Text = "分解要領書PDFﾌｧｲﾙ用ﾌｫﾙﾀﾞ一覧"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblPDF
        '
        Me.lblPDF.AutoSize = True
        Me.lblPDF.Location = New System.Drawing.Point(19, 147)
        Me.lblPDF.Name = "lblPDF"
        Me.lblPDF.Size = New System.Drawing.Size(109, 12)
        Me.lblPDF.TabIndex = 16
        Me.lblPDF.Text = "PDFﾌｧｲﾙ保存ﾌｫﾙﾀﾞ"
        '
        'btnSetPDFFolder
        '
        Me.btnSetPDFFolder.Location = New System.Drawing.Point(497, 160)
        Me.btnSetPDFFolder.Name = "btnSetPDFFolder"
        Me.btnSetPDFFolder.Size = New System.Drawing.Size(76, 22)
        Me.btnSetPDFFolder.TabIndex = 6
        Me.btnSetPDFFolder.Text = "参照"
        Me.btnSetPDFFolder.UseVisualStyleBackColor = True
        '
        'txtPDFFolder
        '
        Me.txtPDFFolder.Location = New System.Drawing.Point(21, 162)
        Me.txtPDFFolder.Name = "txtPDFFolder"
        Me.txtPDFFolder.Size = New System.Drawing.Size(464, 19)
        Me.txtPDFFolder.TabIndex = 5
        '
        'chkPDF
        '
        Me.chkPDF.AutoSize = True
        Me.chkPDF.Location = New System.Drawing.Point(21, 126)
        Me.chkPDF.Name = "chkPDF"
        Me.chkPDF.Size = New System.Drawing.Size(360, 16)
        Me.chkPDF.TabIndex = 4
        Me.chkPDF.Text = "ｲﾗｽﾄﾌｫﾙﾀﾞに該当のSVGﾌｧｲﾙが存在しない場合、PDFﾌｧｲﾙを探す。"
        Me.chkPDF.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 393)
        Me.Controls.Add(Me.chkPDF)
        Me.Controls.Add(Me.lblPDF)
        Me.Controls.Add(Me.btnSetPDFFolder)
        Me.Controls.Add(Me.txtPDFFolder)
        Me.Controls.Add(Me.lblPDFFolder)
        Me.Controls.Add(Me.lblIllustFolder)
        Me.Controls.Add(Me.lblMappingFile)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnDownList)
        Me.Controls.Add(Me.btnUpList)
        Me.Controls.Add(Me.btnRemovePDFFolder)
        Me.Controls.Add(Me.btnAddPDFFolder)
        Me.Controls.Add(Me.btnSetIllustFolder)
        Me.Controls.Add(Me.btnSetMappingFile)
        Me.Controls.Add(Me.lstPDFFolder)
        Me.Controls.Add(Me.txtIllustFolder)
        Me.Controls.Add(Me.txtMappingFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ﾃﾞｰﾀ設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtMappingFile As System.Windows.Forms.TextBox
    Friend WithEvents txtIllustFolder As System.Windows.Forms.TextBox
    Friend WithEvents lstPDFFolder As System.Windows.Forms.ListBox
    Friend WithEvents btnSetMappingFile As System.Windows.Forms.Button
    Friend WithEvents btnSetIllustFolder As System.Windows.Forms.Button
    Friend WithEvents btnAddPDFFolder As System.Windows.Forms.Button
    Friend WithEvents btnRemovePDFFolder As System.Windows.Forms.Button
    Friend WithEvents btnUpList As System.Windows.Forms.Button
    Friend WithEvents btnDownList As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblMappingFile As System.Windows.Forms.Label
    Friend WithEvents lblIllustFolder As System.Windows.Forms.Label
    Friend WithEvents lblPDFFolder As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblPDF As System.Windows.Forms.Label
    Friend WithEvents btnSetPDFFolder As System.Windows.Forms.Button
    Friend WithEvents txtPDFFolder As System.Windows.Forms.TextBox
    Friend WithEvents chkPDF As System.Windows.Forms.CheckBox
End Class
