''' <summary>The data settings job.</summary>
Public Class ConfigTests

    <Fact>
    Public Sub SettingsAreSavedOnOKAndShownAgainAfterARestart()
        ' PDF folders are stored in one key, separated by semicolons, and load as three list
        ' entries in order.
        File.WriteAllText(AftamaINIFile, "[JALVOTEC]" & vbCrLf & "KATOPDFFOLDER=/pdf/a;/pdf/b;/pdf/c" & vbCrLf)
        Dim messages = User.UseDialog(Of frmConfig)(Function(main) main.mnuSetEdit,
                                                     Sub(config)
                                                         config.txtMappingFile.Text = "/data/対応表.csv"
                                                         config.txtIllustFolder.Text = "/data/illust"
                                                         ' Moving /pdf/c up gives a, c, b; removing index 0
                                                         ' then leaves c, b.
                                                         config.lstPDFFolder.SelectedIndex = 2
                                                         config.btnUpList.PerformClick()
                                                         config.lstPDFFolder.SelectedIndex = 0
                                                         config.btnRemovePDFFolder.PerformClick()
                                                         ' With chkPDF checked, an empty PDF output folder
                                                         ' makes OK show a message and keep the form open.
                                                         config.chkPDF.Checked = True
                                                         config.txtPDFFolder.Text = ""
                                                         config.btnOK.PerformClick()
                                                         Assert.True(config.Visible)
                                                         config.txtPDFFolder.Text = "/data/pdfout"
                                                         config.btnOK.PerformClick()
                                                     End Sub)
        ' Only the refused OK shows a message; the second OK saves silently.
        Assert.Equal({"PDFﾌｧｲﾙ保存ﾌｫﾙﾀﾞが設定されていません。設定してください。"}, messages)

        Dim shown As frmConfig = Nothing
        messages = User.UseDialog(Of frmConfig)(Function(main) main.mnuSetEdit,
                                                 Sub(config)
                                                     shown = config
                                                     Assert.Equal("/data/対応表.csv", config.txtMappingFile.Text)
                                                     Assert.Equal("/data/illust", config.txtIllustFolder.Text)
                                                     ' The reordered, shortened folder list survives
                                                     ' being saved and reloaded.
                                                     Assert.Equal({"/pdf/c", "/pdf/b"}, config.lstPDFFolder.Items.Cast(Of String)())
                                                     Assert.True(config.chkPDF.Checked)
                                                     Assert.Equal("/data/pdfout", config.txtPDFFolder.Text)
                                                     config.btnEnd.PerformClick()
                                                 End Sub)
        Assert.NotNull(shown)
        Assert.Empty(messages)
    End Sub
End Class
