' Main window of the tool: on load it prepares the settings file and copies the XSL stylesheets
' into the shared application-data folder, then loads settings and shows the product version in
' the title. Each Tools, Settings and Help menu item opens a dialog modally and then sets that
' form's default instance to Nothing, so the next click opens a freshly built form. Exit stores
' the window bounds back into the settings file before closing.
Imports System.IO

Public Class frmMain

    ' INIファイル読み込み
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' INIファイル読み込み
            If File.Exists(AftamaINIFile) Then
                clsAftamaini = New aftamaini
            Else
                ' When the settings file is missing, an empty one is created in the system default
                ' ANSI encoding so that later saves have a file to write into.
                Dim fs As New StreamWriter(AftamaINIFile, False, System.Text.Encoding.Default)
                fs.Close()
            End If

            ' Only the first stylesheet's presence is checked; if it exists, none of the twelve
            ' are copied. If it is missing but another one already exists, File.Copy (no
            ' overwrite) throws, and the Catch then also skips loading the settings below.
            If Not File.Exists(Application.CommonAppDataPath & "\EN_JALVOTECMain.xsl") Then
                File.Copy(My.Application.Info.DirectoryPath & "\EN_JALVOTECMain.xsl", Application.CommonAppDataPath & "\EN_JALVOTECMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\EN_KATOMMMain.xsl", Application.CommonAppDataPath & "\EN_KATOMMMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\EN_KATONEWSIndex.xsl", Application.CommonAppDataPath & "\EN_KATONEWSIndex.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\EN_KATOOHMMain.xsl", Application.CommonAppDataPath & "\EN_KATOOHMMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\JA_JALVOTECMain.xsl", Application.CommonAppDataPath & "\JA_JALVOTECMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\JA_KATOMMMain.xsl", Application.CommonAppDataPath & "\JA_KATOMMMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\JA_KATONEWSIndex.xsl", Application.CommonAppDataPath & "\JA_KATONEWSIndex.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\JA_KATOOHMMain.xsl", Application.CommonAppDataPath & "\JA_KATOOHMMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\ZH_JALVOTECMain.xsl", Application.CommonAppDataPath & "\ZH_JALVOTECMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\ZH_KATOMMMain.xsl", Application.CommonAppDataPath & "\ZH_KATOMMMain.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\ZH_KATONEWSIndex.xsl", Application.CommonAppDataPath & "\ZH_KATONEWSIndex.xsl")
                File.Copy(My.Application.Info.DirectoryPath & "\ZH_KATOOHMMain.xsl", Application.CommonAppDataPath & "\ZH_KATOOHMMain.xsl")

            End If
            ' Settings must be loaded after the stylesheet copy, because any exception above jumps
            ' straight to the Catch and leaves them unloaded.
            clsAftamaini.INIFileName = AftamaINIFile
            clsAftamaini.LoadINIFile()
            Dim objFileInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)

            Me.Text = "CyreNex.NET Ver." + objFileInfo.ProductVersion
            Dim strVersion As String
            strVersion = Strings.Left(objFileInfo.ProductVersion, InStrRev(objFileInfo.ProductVersion, ".") - 1)
            Me.Text = "CyreNex.NET Ver." & strVersion

        Catch ex As Exception
            MsgBox("INIﾌｧｲﾙﾛｰﾄﾞで次のｴﾗｰが発生しました。ｼｽﾃﾑ担当者に連絡してください。:" + ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
        End Try

    End Sub

    ' Aboutダイアログ表示
    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ' Assigning Nothing to a My.Forms default instance disposes it, so no state from this
        ' dialog carries over to the next time it is opened.
        frmAbout.ShowDialog()
        ' メモリを解放
        frmAbout = Nothing
    End Sub

    '設定ダイアログ表示
    Private Sub mnuSetEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetEdit.Click
        frmConfig.ShowDialog()
        ' メモリを解放
        frmConfig = Nothing
    End Sub

    ' 変換ダイアログ表示
    Private Sub mnuToolsaftama_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsaftama.Click
        frmJalvotec.ShowDialog()
        ' メモリを解放
        frmJalvotec = Nothing
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        '終了時にINIファイルを書き込み
        Try
            ' Bounds are saved only when the window is not minimized, because a minimized window
            ' reports off-screen coordinates that would restore it out of view.
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                With clsAftamaini
                    ' Position and size are stored as strings, and UpdateINIFile then writes them
                    ' to the file.
                    .MainLeft = CStr(Me.Left)
                    .MainTop = CStr(Me.Top)
                    .MainWidth = CStr(Me.Width)
                    .MainHeight = CStr(Me.Height)
                End With
                clsAftamaini.UpdateINIFile()
            End If
            ' フォーム クローズ
            Me.Close()

        Catch ex As Exception
            ' The settings could not be saved; the user is told and the program still ends.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ｴﾗｰ")
            Me.Close()
        End Try
    End Sub

    Private Sub mnuToolsCreateMainHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsCreateMainHTML.Click
        frmCreateMainHTML.ShowDialog()
        ' メモリを解放
        frmCreateMainHTML = Nothing
    End Sub

    Private Sub mnuToolsCreateNewsIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsCreateNewsIndex.Click
        frmCreateNewsIndex.ShowDialog()
        ' メモリを解放
        frmCreateNewsIndex = Nothing
    End Sub

    Private Sub mnuToolsMMBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsMMBook.Click
        frmCreateMMManualBook.ShowDialog()
        ' メモリを解放
        frmCreateMMManualBook = Nothing
    End Sub

    Private Sub mnuToolsOHBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOHBook.Click
        frmOHManualBook.ShowDialog()
        ' メモリを解放
        frmOHManualBook = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as the other menu items: show modally, then release the default instance so the
    ''' campaign dialog is rebuilt on its next use.
    ''' </summary>
    Private Sub mnuToolsCampaign_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsCampaign.Click
        frmCampaign.ShowDialog()
        ' メモリを解放
        frmCampaign = Nothing
    End Sub
End Class
