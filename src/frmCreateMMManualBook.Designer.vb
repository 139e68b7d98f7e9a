<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateMMManualBook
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
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnCreateMMBook = New System.Windows.Forms.Button()
        Me.btnGetOutFolder = New System.Windows.Forms.Button()
        Me.btnGetPDFFolder = New System.Windows.Forms.Button()
        Me.btnGetInFolder = New System.Windows.Forms.Button()
        Me.lblOutFolder = New System.Windows.Forms.Label()
        Me.lblPDFFolder = New System.Windows.Forms.Label()
        Me.lblInFolder = New System.Windows.Forms.Label()
        Me.txtOutFolder = New System.Windows.Forms.TextBox()
        Me.txtPDFFolder = New System.Windows.Forms.TextBox()
        Me.txtInFolder = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(616, 172)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 7
        Me.btnEnd.Text = "ｷｬﾝｾﾙ"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnCreateMMBook
        '
        Me.btnCreateMMBook.Location = New System.Drawing.Point(534, 172)
        Me.btnCreateMMBook.Name = "btnCreateMMBook"
        Me.btnCreateMMBook.Size = New System.Drawing.Size(76, 35)
        Me.btnCreateMMBook.TabIndex = 6
        Me.btnCreateMMBook.Text = "実行"
        Me.btnCreateMMBook.UseVisualStyleBackColor = True
        '
        'btnGetOutFolder
        '
        Me.btnGetOutFolder.Location = New System.Drawing.Point(632, 109)
        Me.btnGetOutFolder.Name = "btnGetOutFolder"
        Me.btnGetOutFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnGetOutFolder.TabIndex = 5
        Me.btnGetOutFolder.Text = "参照"
        Me.btnGetOutFolder.UseVisualStyleBackColor = True
        '
        'btnGetPDFFolder
        '
        Me.btnGetPDFFolder.Location = New System.Drawing.Point(632, 71)
        Me.btnGetPDFFolder.Name = "btnGetPDFFolder"
        Me.btnGetPDFFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnGetPDFFolder.TabIndex = 3
        Me.btnGetPDFFolder.Text = "参照"
        Me.btnGetPDFFolder.UseVisualStyleBackColor = True
        '
        'btnGetInFolder
        '
        Me.btnGetInFolder.Location = New System.Drawing.Point(632, 33)
        Me.btnGetInFolder.Name = "btnGetInFolder"
        Me.btnGetInFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnGetInFolder.TabIndex = 1
        Me.btnGetInFolder.Text = "参照"
        Me.btnGetInFolder.UseVisualStyleBackColor = True
        '
        'lblOutFolder
        '
        Me.lblOutFolder.AutoSize = True
        Me.lblOutFolder.Location = New System.Drawing.Point(29, 113)
        Me.lblOutFolder.Name = "lblOutFolder"
        Me.lblOutFolder.Size = New System.Drawing.Size(71, 12)
        Me.lblOutFolder.TabIndex = 18
        Me.lblOutFolder.Text = "出力先ﾌｫﾙﾀﾞ"
        '
        'lblPDFFolder
        '
        Me.lblPDFFolder.AutoSize = True
        Me.lblPDFFolder.Location = New System.Drawing.Point(29, 75)
        Me.lblPDFFolder.Name = "lblPDFFolder"
        Me.lblPDFFolder.Size = New System.Drawing.Size(93, 12)
        Me.lblPDFFolder.TabIndex = 17
        Me.lblPDFFolder.Text = "印刷用PDFﾌｫﾙﾀﾞ"
        '
        'lblInFolder
        '
        Me.lblInFolder.AutoSize = True
        Me.lblInFolder.Location = New System.Drawing.Point(29, 37)
        Me.lblInFolder.Name = "lblInFolder"
        Me.lblInFolder.Size = New System.Drawing.Size(168, 12)
        Me.lblInFolder.TabIndex = 14
        Me.lblInFolder.Text = "整備ﾏﾆｭｱﾙXMLﾌｧｲﾙ保存ﾌｫﾙﾀﾞ"
        '
        'txtOutFolder
        '
        Me.txtOutFolder.Location = New System.Drawing.Point(203, 110)
        Me.txtOutFolder.Name = "txtOutFolder"
        Me.txtOutFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtOutFolder.TabIndex = 4
        '
        'txtPDFFolder
        '
        Me.txtPDFFolder.Location = New System.Drawing.Point(203, 72)
        Me.txtPDFFolder.Name = "txtPDFFolder"
        Me.txtPDFFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtPDFFolder.TabIndex = 2
        '
        'txtInFolder
        '
        Me.txtInFolder.Location = New System.Drawing.Point(203, 34)
        Me.txtInFolder.Name = "txtInFolder"
        Me.txtInFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtInFolder.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 229)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(724, 22)
        Me.StatusStrip1.TabIndex = 24
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'frmCreateMMManualBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 251)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnCreateMMBook)
        Me.Controls.Add(Me.btnGetOutFolder)
        Me.Controls.Add(Me.btnGetPDFFolder)
        Me.Controls.Add(Me.btnGetInFolder)
        Me.Controls.Add(Me.lblOutFolder)
        Me.Controls.Add(Me.lblPDFFolder)
        Me.Controls.Add(Me.lblInFolder)
        Me.Controls.Add(Me.txtOutFolder)
        Me.Controls.Add(Me.txtPDFFolder)
        Me.Controls.Add(Me.txtInFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCreateMMManualBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "整備ﾏﾆｭｱﾙﾌﾞｯｸ作成"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnCreateMMBook As System.Windows.Forms.Button
    Friend WithEvents btnGetOutFolder As System.Windows.Forms.Button
    Friend WithEvents btnGetPDFFolder As System.Windows.Forms.Button
    Friend WithEvents btnGetInFolder As System.Windows.Forms.Button
    Friend WithEvents lblOutFolder As System.Windows.Forms.Label
    Friend WithEvents lblInFolder As System.Windows.Forms.Label
    Friend WithEvents txtOutFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtPDFFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtInFolder As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblPDFFolder As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
