''' <summary>The data settings job.</summary>
Public Class ConfigTests

    <Fact>
    Public Sub SettingsAreSavedOnOKAndShownAgainAfterARestart()
        File.WriteAllText(AftamaINIFile, "[JALVOTEC]" & vbCrLf & "KATOPDFFOLDER=/pdf/a;/pdf/b;/pdf/c" & vbCrLf)
        Dim person As New User
        person.Run(Sub(f)
                       If TypeOf f Is frmMain Then
                           DirectCast(f, frmMain).mnuSetEdit.PerformClick()
                           DirectCast(f, frmMain).mnuFileExit.PerformClick()
                           Exit Sub
                       End If
                       Dim config = DirectCast(f, frmConfig)
                       config.txtMappingFile.Text = "/data/マッピング.csv"
                       config.txtIllustFolder.Text = "/data/illust"
                       config.lstPDFFolder.SelectedIndex = 2
                       config.btnUpList.PerformClick()
                       config.lstPDFFolder.SelectedIndex = 0
                       config.btnRemovePDFFolder.PerformClick()
                       config.chkPDF.Checked = True
                       config.txtPDFFolder.Text = ""
                       config.btnOK.PerformClick()
                       Assert.True(config.Visible)
                       config.txtPDFFolder.Text = "/data/pdfout"
                       config.btnOK.PerformClick()
                   End Sub)
        Assert.Equal({"PDFﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。設定してください。"}, person.Messages)

        Dim shown As frmConfig = Nothing
        person = New User
        person.Run(Sub(f)
                       If TypeOf f Is frmMain Then
                           DirectCast(f, frmMain).mnuSetEdit.PerformClick()
                           DirectCast(f, frmMain).mnuFileExit.PerformClick()
                       Else
                           shown = DirectCast(f, frmConfig)
                           Assert.Equal("/data/マッピング.csv", shown.txtMappingFile.Text)
                           Assert.Equal("/data/illust", shown.txtIllustFolder.Text)
                           Assert.Equal({"/pdf/c", "/pdf/b"}, shown.lstPDFFolder.Items.Cast(Of String)())
                           Assert.True(shown.chkPDF.Checked)
                           Assert.Equal("/data/pdfout", shown.txtPDFFolder.Text)
                           shown.btnEnd.PerformClick()
                       End If
                   End Sub)
        Assert.NotNull(shown)
        Assert.Empty(person.Messages)
    End Sub
End Class
