<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.Menu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsaftama = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsOHBook = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsMMBook = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsCreateMainHTML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsCreateNewsIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsCampaign = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuSet, Me.mnuHelp})
        Me.Menu1.Location = New System.Drawing.Point(0, 0)
        Me.Menu1.Name = "Menu1"
        Me.Menu1.Size = New System.Drawing.Size(587, 24)
        Me.Menu1.TabIndex = 0
        Me.Menu1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.ShortcutKeyDisplayString = ""
        Me.mnuFile.Size = New System.Drawing.Size(67, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(152, 22)
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsaftama, Me.mnuToolsCampaign, Me.ToolStripSeparator1, Me.mnuToolsOHBook, Me.ToolStripSeparator2, Me.mnuToolsMMBook, Me.ToolStripSeparator3, Me.mnuToolsCreateMainHTML, Me.mnuToolsCreateNewsIndex})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.ShortcutKeyDisplayString = ""
        Me.mnuTools.Size = New System.Drawing.Size(60, 20)
        Me.mnuTools.Text = "ツール(&T)"
        '
        'mnuToolsaftama
        '
        Me.mnuToolsaftama.Name = "mnuToolsaftama"
        Me.mnuToolsaftama.ShortcutKeyDisplayString = ""
        Me.mnuToolsaftama.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsaftama.Text = "aftama変換(&a)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(219, 6)
        '
        'mnuToolsOHBook
        '
        Me.mnuToolsOHBook.Name = "mnuToolsOHBook"
        Me.mnuToolsOHBook.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsOHBook.Text = "分解要領書ブックの作成(&O)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(219, 6)
        '
        'mnuToolsMMBook
        '
        Me.mnuToolsMMBook.Name = "mnuToolsMMBook"
        Me.mnuToolsMMBook.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsMMBook.Text = "整備マニュアルブックの作成(&M)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(219, 6)
        '
        'mnuToolsCreateMainHTML
        '
        Me.mnuToolsCreateMainHTML.Name = "mnuToolsCreateMainHTML"
        Me.mnuToolsCreateMainHTML.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsCreateMainHTML.Text = "メインHTMLの作成(&H)"
        '
        'mnuToolsCreateNewsIndex
        '
        Me.mnuToolsCreateNewsIndex.Name = "mnuToolsCreateNewsIndex"
        Me.mnuToolsCreateNewsIndex.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsCreateNewsIndex.Text = "ニュース目次HTMLの作成(N)"
        '
        'mnuSet
        '
        Me.mnuSet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetEdit})
        Me.mnuSet.Name = "mnuSet"
        Me.mnuSet.ShortcutKeyDisplayString = ""
        Me.mnuSet.Size = New System.Drawing.Size(57, 20)
        Me.mnuSet.Text = "設定(&S)"
        '
        'mnuSetEdit
        '
        Me.mnuSetEdit.Name = "mnuSetEdit"
        Me.mnuSetEdit.ShortcutKeyDisplayString = ""
        Me.mnuSetEdit.Size = New System.Drawing.Size(152, 22)
        Me.mnuSetEdit.Text = "データ設定(&S)"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.ShortcutKeyDisplayString = ""
        Me.mnuHelp.Size = New System.Drawing.Size(65, 20)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.ShortcutKeyDisplayString = ""
        Me.mnuHelpAbout.Size = New System.Drawing.Size(158, 22)
        Me.mnuHelpAbout.Text = "バージョン情報(&A)"
        '
        'mnuToolsCampaign
        '
        Me.mnuToolsCampaign.Name = "mnuToolsCampaign"
        Me.mnuToolsCampaign.Size = New System.Drawing.Size(242, 22)
        Me.mnuToolsCampaign.Text = "キャンペーンブック用aftama変換 (&c)"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(587, 300)
        Me.Controls.Add(Me.Menu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.Menu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CyreNex"
        Me.Menu1.ResumeLayout(False)
        Me.Menu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Menu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsaftama As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsOHBook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsMMBook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsCreateMainHTML As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsCreateNewsIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsCampaign As System.Windows.Forms.ToolStripMenuItem
End Class
