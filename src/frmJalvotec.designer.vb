<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJalvotec
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.txtPLFolder = New System.Windows.Forms.TextBox
        Me.txtSRC = New System.Windows.Forms.TextBox
        Me.txtOHXLSFolder = New System.Windows.Forms.TextBox
        Me.txtUnitBookList = New System.Windows.Forms.TextBox
        Me.lblPLFolder = New System.Windows.Forms.Label
        Me.lblSRC = New System.Windows.Forms.Label
        Me.lblOHXLSFolder = New System.Windows.Forms.Label
        Me.lblUnitBookList = New System.Windows.Forms.Label
        Me.btnSetPLFolder = New System.Windows.Forms.Button
        Me.btnSetSRC = New System.Windows.Forms.Button
        Me.btnSetOHXLSFolder = New System.Windows.Forms.Button
        Me.btnSetUnitBookList = New System.Windows.Forms.Button
        Me.btnEnd = New System.Windows.Forms.Button
        Me.btnConvKF = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPLFolder
        '
        Me.txtPLFolder.Location = New System.Drawing.Point(186, 27)
        Me.txtPLFolder.Name = "txtPLFolder"
        Me.txtPLFolder.Size = New System.Drawing.Size(447, 19)
        Me.txtPLFolder.TabIndex = 0
        '
        'txtSRC
        '
        Me.txtSRC.Location = New System.Drawing.Point(186, 65)
        Me.txtSRC.Name = "txtSRC"
        Me.txtSRC.Size = New System.Drawing.Size(447, 19)
        Me.txtSRC.TabIndex = 2
        '
        'txtOHXLSFolder
        '
        Me.txtOHXLSFolder.Location = New System.Drawing.Point(186, 103)
        Me.txtOHXLSFolder.Name = "txtOHXLSFolder"
        Me.txtOHXLSFolder.Size = New System.Drawing.Size(447, 19)
        Me.txtOHXLSFolder.TabIndex = 4
        '
        'txtUnitBookList
        '
        Me.txtUnitBookList.Location = New System.Drawing.Point(186, 142)
        Me.txtUnitBookList.Name = "txtUnitBookList"
        Me.txtUnitBookList.Size = New System.Drawing.Size(447, 19)
        Me.txtUnitBookList.TabIndex = 6
        '
        'lblPLFolder
        '
        Me.lblPLFolder.AutoSize = True
        Me.lblPLFolder.Location = New System.Drawing.Point(12, 30)
        Me.lblPLFolder.Name = "lblPLFolder"
        Me.lblPLFolder.Size = New System.Drawing.Size(123, 12)
        Me.lblPLFolder.TabIndex = 4
        Me.lblPLFolder.Text = "部品表関連ﾌｧｲﾙﾌｫﾙﾀﾞ"
        '
        'lblSRC
        '
        Me.lblSRC.AutoSize = True
        Me.lblSRC.Location = New System.Drawing.Point(12, 68)
        Me.lblSRC.Name = "lblSRC"
        Me.lblSRC.Size = New System.Drawing.Size(115, 12)
        Me.lblSRC.TabIndex = 5
        Me.lblSRC.Text = "aftamaｿｰｽﾌﾞｯｸﾌｫﾙﾀﾞ"
        '
        'lblOHXLSFolder
        '
        Me.lblOHXLSFolder.AutoSize = True
        Me.lblOHXLSFolder.Location = New System.Drawing.Point(12, 106)
        Me.lblOHXLSFolder.Name = "lblOHXLSFolder"
        Me.lblOHXLSFolder.Size = New System.Drawing.Size(163, 12)
        Me.lblOHXLSFolder.TabIndex = 6
        Me.lblOHXLSFolder.Text = "分解要領書Excelﾌｧｲﾙ用ﾌｫﾙﾀﾞ"
        '
        'lblUnitBookList
        '
        Me.lblUnitBookList.AutoSize = True
        Me.lblUnitBookList.Location = New System.Drawing.Point(12, 145)
        Me.lblUnitBookList.Name = "lblUnitBookList"
        Me.lblUnitBookList.Size = New System.Drawing.Size(105, 12)
        Me.lblUnitBookList.TabIndex = 7
        Me.lblUnitBookList.Text = "UNITﾌﾞｯｸ一覧ﾌｧｲﾙ"
        '
        'btnSetPLFolder
        '
        Me.btnSetPLFolder.Location = New System.Drawing.Point(644, 26)
        Me.btnSetPLFolder.Name = "btnSetPLFolder"
        Me.btnSetPLFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnSetPLFolder.TabIndex = 1
        Me.btnSetPLFolder.Text = "参照"
        Me.btnSetPLFolder.UseVisualStyleBackColor = True
        '
        'btnSetSRC
        '
        Me.btnSetSRC.Location = New System.Drawing.Point(644, 64)
        Me.btnSetSRC.Name = "btnSetSRC"
        Me.btnSetSRC.Size = New System.Drawing.Size(60, 21)
        Me.btnSetSRC.TabIndex = 3
        Me.btnSetSRC.Text = "参照"
        Me.btnSetSRC.UseVisualStyleBackColor = True
        '
        'btnSetOHXLSFolder
        '
        Me.btnSetOHXLSFolder.Location = New System.Drawing.Point(644, 102)
        Me.btnSetOHXLSFolder.Name = "btnSetOHXLSFolder"
        Me.btnSetOHXLSFolder.Size = New System.Drawing.Size(60, 21)
        Me.btnSetOHXLSFolder.TabIndex = 5
        Me.btnSetOHXLSFolder.Text = "参照"
        Me.btnSetOHXLSFolder.UseVisualStyleBackColor = True
        '
        'btnSetUnitBookList
        '
        Me.btnSetUnitBookList.Location = New System.Drawing.Point(644, 141)
        Me.btnSetUnitBookList.Name = "btnSetUnitBookList"
        Me.btnSetUnitBookList.Size = New System.Drawing.Size(60, 21)
        Me.btnSetUnitBookList.TabIndex = 7
        Me.btnSetUnitBookList.Text = "参照"
        Me.btnSetUnitBookList.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(628, 182)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(76, 35)
        Me.btnEnd.TabIndex = 9
        Me.btnEnd.Text = "ｷｬﾝｾﾙ"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnConvKF
        '
        Me.btnConvKF.Location = New System.Drawing.Point(540, 182)
        Me.btnConvKF.Name = "btnConvKF"
        Me.btnConvKF.Size = New System.Drawing.Size(76, 35)
        Me.btnConvKF.TabIndex = 8
        Me.btnConvKF.Text = "実行"
        Me.btnConvKF.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 228)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(724, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'frmJalvotec
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 250)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnConvKF)
        Me.Controls.Add(Me.btnSetUnitBookList)
        Me.Controls.Add(Me.btnSetOHXLSFolder)
        Me.Controls.Add(Me.btnSetSRC)
        Me.Controls.Add(Me.btnSetPLFolder)
        Me.Controls.Add(Me.lblUnitBookList)
        Me.Controls.Add(Me.lblOHXLSFolder)
        Me.Controls.Add(Me.lblSRC)
        Me.Controls.Add(Me.lblPLFolder)
        Me.Controls.Add(Me.txtUnitBookList)
        Me.Controls.Add(Me.txtOHXLSFolder)
        Me.Controls.Add(Me.txtSRC)
        Me.Controls.Add(Me.txtPLFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmJalvotec"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "青葉工機データ作成"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPLFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtSRC As System.Windows.Forms.TextBox
    Friend WithEvents txtOHXLSFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtUnitBookList As System.Windows.Forms.TextBox
    Friend WithEvents lblPLFolder As System.Windows.Forms.Label
    Friend WithEvents lblSRC As System.Windows.Forms.Label
    Friend WithEvents lblOHXLSFolder As System.Windows.Forms.Label
    Friend WithEvents lblUnitBookList As System.Windows.Forms.Label
    Friend WithEvents btnSetPLFolder As System.Windows.Forms.Button
    Friend WithEvents btnSetSRC As System.Windows.Forms.Button
    Friend WithEvents btnSetOHXLSFolder As System.Windows.Forms.Button
    Friend WithEvents btnSetUnitBookList As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnConvKF As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
