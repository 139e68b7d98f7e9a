<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateNewsIndex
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
        Me.btnCreateNewsIndexHTML = New System.Windows.Forms.Button()
        Me.btnGetOutFolder = New System.Windows.Forms.Button()
        Me.btnGetInFile = New System.Windows.Forms.Button()
        Me.lblOutFolder = New System.Windows.Forms.Label()
        Me.lblOHXLSFolder = New System.Windows.Forms.Label()
        Me.txtOutFolder = New System.Windows.Forms.TextBox()
        Me.txtInFile = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(559, 137)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 17
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnCreateNewsIndexHTML
        '
        Me.btnCreateNewsIndexHTML.Location = New System.Drawing.Point(471, 137)
        Me.btnCreateNewsIndexHTML.Name = "btnCreateNewsIndexHTML"
        Me.btnCreateNewsIndexHTML.Size = New System.Drawing.Size(76, 35)
        Me.btnCreateNewsIndexHTML.TabIndex = 16
        Me.btnCreateNewsIndexHTML.Text = "実行"
        Me.btnCreateNewsIndexHTML.UseVisualStyleBackColor = True
        '
        'btnGetOutFolder
        '
        Me.btnGetOutFolder.Location = New System.Drawing.Point(575, 76)
        Me.btnGetOutFolder.Name = "btnGetOutFolder"
        Me.btnGetOutFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnGetOutFolder.TabIndex = 15
        Me.btnGetOutFolder.Text = "参照"
        Me.btnGetOutFolder.UseVisualStyleBackColor = True
        '
        'btnGetInFile
        '
        Me.btnGetInFile.Location = New System.Drawing.Point(575, 38)
        Me.btnGetInFile.Name = "btnGetInFile"
        Me.btnGetInFile.Size = New System.Drawing.Size(60, 21)
        Me.btnGetInFile.TabIndex = 13
        Me.btnGetInFile.Text = "参照"
        Me.btnGetInFile.UseVisualStyleBackColor = True
        '
        'lblOutFolder
        '
        Me.lblOutFolder.AutoSize = True
        Me.lblOutFolder.Location = New System.Drawing.Point(17, 79)
        Me.lblOutFolder.Name = "lblOutFolder"
        Me.lblOutFolder.Size = New System.Drawing.Size(71, 12)
        Me.lblOutFolder.TabIndex = 19
        Me.lblOutFolder.Text = "出力先ﾌｫﾙﾀﾞ"
        '
        'lblOHXLSFolder
        '
        Me.lblOHXLSFolder.AutoSize = True
        Me.lblOHXLSFolder.Location = New System.Drawing.Point(17, 41)
        Me.lblOHXLSFolder.Name = "lblOHXLSFolder"
        Me.lblOHXLSFolder.Size = New System.Drawing.Size(114, 12)
        Me.lblOHXLSFolder.TabIndex = 18
        Me.lblOHXLSFolder.Text = "ﾆｭｰｽ一覧Excelﾌｧｲﾙ"
        '
        'txtOutFolder
        '
        Me.txtOutFolder.Location = New System.Drawing.Point(146, 77)
        Me.txtOutFolder.Name = "txtOutFolder"
        Me.txtOutFolder.Size = New System.Drawing.Size(415, 19)
        Me.txtOutFolder.TabIndex = 14
        '
        'txtInFile
        '
        Me.txtInFile.Location = New System.Drawing.Point(146, 38)
        Me.txtInFile.Name = "txtInFile"
        Me.txtInFile.Size = New System.Drawing.Size(415, 19)
        Me.txtInFile.TabIndex = 12
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 197)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(654, 22)
        Me.StatusStrip1.TabIndex = 20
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
        'frmCreateNewsIndex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(654, 219)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnCreateNewsIndexHTML)
        Me.Controls.Add(Me.btnGetOutFolder)
        Me.Controls.Add(Me.btnGetInFile)
        Me.Controls.Add(Me.lblOutFolder)
        Me.Controls.Add(Me.lblOHXLSFolder)
        Me.Controls.Add(Me.txtOutFolder)
        Me.Controls.Add(Me.txtInFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCreateNewsIndex"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ﾆｭｰｽ目次HTML作成処理"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnCreateNewsIndexHTML As System.Windows.Forms.Button
    Friend WithEvents btnGetOutFolder As System.Windows.Forms.Button
    Friend WithEvents btnGetInFile As System.Windows.Forms.Button
    Friend WithEvents lblOutFolder As System.Windows.Forms.Label
    Friend WithEvents lblOHXLSFolder As System.Windows.Forms.Label
    Friend WithEvents txtOutFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtInFile As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
