<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOHManualBook
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSetSRC = New System.Windows.Forms.Button()
        Me.btnSetPLFolder = New System.Windows.Forms.Button()
        Me.lblOutFolder = New System.Windows.Forms.Label()
        Me.lblOHXLSFolder = New System.Windows.Forms.Label()
        Me.txtOutFolder = New System.Windows.Forms.TextBox()
        Me.txtOHXLSFolder = New System.Windows.Forms.TextBox()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnCreateOHMBook = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSetSRC
        '
        Me.btnSetSRC.Location = New System.Drawing.Point(651, 73)
        Me.btnSetSRC.Name = "btnSetSRC"
        Me.btnSetSRC.Size = New System.Drawing.Size(60, 21)
        Me.btnSetSRC.TabIndex = 3
        Me.btnSetSRC.Text = "参照"
        Me.btnSetSRC.UseVisualStyleBackColor = True
        '
        'btnSetPLFolder
        '
        Me.btnSetPLFolder.Location = New System.Drawing.Point(651, 35)
        Me.btnSetPLFolder.Name = "btnSetPLFolder"
        Me.btnSetPLFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnSetPLFolder.TabIndex = 1
        Me.btnSetPLFolder.Text = "参照"
        Me.btnSetPLFolder.UseVisualStyleBackColor = True
        '
        'lblOutFolder
        '
        Me.lblOutFolder.AutoSize = True
        Me.lblOutFolder.Location = New System.Drawing.Point(12, 77)
        Me.lblOutFolder.Name = "lblOutFolder"
        Me.lblOutFolder.Size = New System.Drawing.Size(71, 12)
        Me.lblOutFolder.TabIndex = 11
        Me.lblOutFolder.Text = "出力先ﾌｫﾙﾀﾞ"
        '
        'lblOHXLSFolder
        '
        Me.lblOHXLSFolder.AutoSize = True
        Me.lblOHXLSFolder.Location = New System.Drawing.Point(12, 39)
        Me.lblOHXLSFolder.Name = "lblOHXLSFolder"
        Me.lblOHXLSFolder.Size = New System.Drawing.Size(199, 12)
        Me.lblOHXLSFolder.TabIndex = 10
        Me.lblOHXLSFolder.Text = "分解要領書一覧Excelﾌｧｲﾙ保存ﾌｫﾙﾀﾞ"
        '
        'txtOutFolder
        '
        Me.txtOutFolder.Location = New System.Drawing.Point(222, 74)
        Me.txtOutFolder.Name = "txtOutFolder"
        Me.txtOutFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtOutFolder.TabIndex = 2
        '
        'txtOHXLSFolder
        '
        Me.txtOHXLSFolder.Location = New System.Drawing.Point(222, 36)
        Me.txtOHXLSFolder.Name = "txtOHXLSFolder"
        Me.txtOHXLSFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtOHXLSFolder.TabIndex = 0
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(635, 131)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 5
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnCreateOHMBook
        '
        Me.btnCreateOHMBook.Location = New System.Drawing.Point(547, 131)
        Me.btnCreateOHMBook.Name = "btnCreateOHMBook"
        Me.btnCreateOHMBook.Size = New System.Drawing.Size(76, 35)
        Me.btnCreateOHMBook.TabIndex = 4
        Me.btnCreateOHMBook.Text = "実行"
        Me.btnCreateOHMBook.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 197)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(724, 22)
        Me.StatusStrip1.TabIndex = 14
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'frmOHManualBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 219)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnCreateOHMBook)
        Me.Controls.Add(Me.btnSetSRC)
        Me.Controls.Add(Me.btnSetPLFolder)
        Me.Controls.Add(Me.lblOutFolder)
        Me.Controls.Add(Me.lblOHXLSFolder)
        Me.Controls.Add(Me.txtOutFolder)
        Me.Controls.Add(Me.txtOHXLSFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmOHManualBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "分解要領書ﾌﾞｯｸ作成"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetSRC As Button
    Friend WithEvents btnSetPLFolder As Button
    Friend WithEvents lblOutFolder As Label
    Friend WithEvents lblOHXLSFolder As Label
    Friend WithEvents txtOutFolder As TextBox
    Friend WithEvents txtOHXLSFolder As TextBox
    Friend WithEvents btnEnd As Button
    Friend WithEvents btnCreateOHMBook As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
End Class
