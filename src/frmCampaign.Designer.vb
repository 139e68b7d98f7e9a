<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCampaign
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
        Me.btnConvKF = New System.Windows.Forms.Button()
        Me.btnSetSRC = New System.Windows.Forms.Button()
        Me.btnSetPLFolder = New System.Windows.Forms.Button()
        Me.lblSRC = New System.Windows.Forms.Label()
        Me.lblPLFolder = New System.Windows.Forms.Label()
        Me.txtSRC = New System.Windows.Forms.TextBox()
        Me.txtExcelFile = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(762, 138)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 23
        Me.btnEnd.Text = "ｷｬﾝｾﾙ"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnConvKF
        '
        Me.btnConvKF.Location = New System.Drawing.Point(674, 138)
        Me.btnConvKF.Name = "btnConvKF"
        Me.btnConvKF.Size = New System.Drawing.Size(76, 35)
        Me.btnConvKF.TabIndex = 22
        Me.btnConvKF.Text = "実行"
        Me.btnConvKF.UseVisualStyleBackColor = True
        '
        'btnSetSRC
        '
        Me.btnSetSRC.Location = New System.Drawing.Point(778, 78)
        Me.btnSetSRC.Name = "btnSetSRC"
        Me.btnSetSRC.Size = New System.Drawing.Size(60, 21)
        Me.btnSetSRC.TabIndex = 13
        Me.btnSetSRC.Text = "参照"
        Me.btnSetSRC.UseVisualStyleBackColor = True
        '
        'btnSetPLFolder
        '
        Me.btnSetPLFolder.Location = New System.Drawing.Point(778, 40)
        Me.btnSetPLFolder.Name = "btnSetPLFolder"
        Me.btnSetPLFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnSetPLFolder.TabIndex = 11
        Me.btnSetPLFolder.Text = "参照"
        Me.btnSetPLFolder.UseVisualStyleBackColor = True
        '
        'lblSRC
        '
        Me.lblSRC.AutoSize = True
        Me.lblSRC.Location = New System.Drawing.Point(32, 82)
        Me.lblSRC.Name = "lblSRC"
        Me.lblSRC.Size = New System.Drawing.Size(115, 12)
        Me.lblSRC.TabIndex = 17
        Me.lblSRC.Text = "aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞ"
        '
        'lblPLFolder
        '
        Me.lblPLFolder.AutoSize = True
        Me.lblPLFolder.Location = New System.Drawing.Point(32, 44)
        Me.lblPLFolder.Name = "lblPLFolder"
        Me.lblPLFolder.Size = New System.Drawing.Size(129, 12)
        Me.lblPLFolder.TabIndex = 14
        Me.lblPLFolder.Text = "ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙ"
        '
        'txtSRC
        '
        Me.txtSRC.Location = New System.Drawing.Point(193, 79)
        Me.txtSRC.Name = "txtSRC"
        Me.txtSRC.Size = New System.Drawing.Size(579, 19)
        Me.txtSRC.TabIndex = 12
        '
        'txtExcelFile
        '
        Me.txtExcelFile.Location = New System.Drawing.Point(193, 41)
        Me.txtExcelFile.Name = "txtExcelFile"
        Me.txtExcelFile.Size = New System.Drawing.Size(579, 19)
        Me.txtExcelFile.TabIndex = 10
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 198)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(864, 22)
        Me.StatusStrip1.TabIndex = 24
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
        'frmCampaign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(864, 220)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnConvKF)
        Me.Controls.Add(Me.btnSetSRC)
        Me.Controls.Add(Me.btnSetPLFolder)
        Me.Controls.Add(Me.lblSRC)
        Me.Controls.Add(Me.lblPLFolder)
        Me.Controls.Add(Me.txtSRC)
        Me.Controls.Add(Me.txtExcelFile)
        Me.Name = "frmCampaign"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ｷｬﾝﾍﾟｰﾝﾌﾞｯｸ用aftamaｿｰｽ作成処理"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnConvKF As System.Windows.Forms.Button
    Friend WithEvents btnSetSRC As System.Windows.Forms.Button
    Friend WithEvents btnSetPLFolder As System.Windows.Forms.Button
    Friend WithEvents lblSRC As System.Windows.Forms.Label
    Friend WithEvents lblPLFolder As System.Windows.Forms.Label
    Friend WithEvents txtSRC As System.Windows.Forms.TextBox
    Friend WithEvents txtExcelFile As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
