Imports System.Text

''' <summary>The campaign conversion job (frmCampaign).</summary>
Public Class CampaignTests

    ''' <summary>Runs the conversion from the menu; returns the messages shown.</summary>
    Private Shared Function Convert(workbook As String, src As String) As List(Of String)
        ' The form is opened through its menu item. The fields are filled, the conversion is
        ' clicked, and End closes the dialog so the messages can be returned.
        Return User.UseDialog(Of frmCampaign)(Function(main) main.mnuToolsCampaign,
                              Sub(form)
                                  form.txtExcelFile.Text = workbook
                                  form.txtSRC.Text = src
                                  form.btnConvKF.PerformClick()
                                  form.btnEnd.PerformClick()
                              End Sub)
    End Function

    Private Shared Function PLRow(item As String, part As String) As String()
        ' Range(3, 28) yields 3 through 30, so each row has 30 cells: the item code, the part,
        ' then c3 to c30.
        Return {item, part}.Concat(Enumerable.Range(3, 28).Select(Function(c) "c" & c)).ToArray()
    End Function

    <Fact>
    Public Sub EachIndexItemBecomesAPLFileAndTheIndexIsWritten()
        Dim root = User.NewFolder()
        ' The first INDEX row names the output folder K01. In the PL sheet, a B1 row separates the
        ' last A1 row (P-9) from the first two A1 rows.
        WriteWorkbook(root & "/campaign.xlsx",
                      Sheet("INDEX", {"K01", "h2", "h3", "h4", "h5"}, {"A1", "Item A", "a3", "a4", "a5"}, {"B1", "Item B", "b3", "b4", "b5"}),
                      Sheet("PL", PLRow("A1", "P-1"), PLRow("A1", "P-2"), PLRow("B1", "P-3"), PLRow("A1", "P-9")))

        Assert.Equal({"処理が終了しました"}, Convert(root & "/campaign.xlsx", root))

        ' The item file starts with its INDEX row, then lists P-1 and P-2 only; P-9, which comes
        ' after the B1 row, is left out.
        Assert.Equal({"A1" & vbTab & "Item A" & vbTab & "a3" & vbTab & "a4" & vbTab & "a5",
                      String.Join(vbTab, PLRow("A1", "P-1")), String.Join(vbTab, PLRow("A1", "P-2"))},
                     File.ReadAllLines(root & "/K01/PL/A1.txt"))
        ' B1 gets its INDEX row and its single PL row.
        Assert.Equal(2, File.ReadAllLines(root & "/K01/PL/B1.txt").Length)
        ' The first line carries the INDEX header row. Each item line leaves column 2 empty, drops
        ' its fifth cell, and ends in five tabs.
        Assert.Equal({"NOTHING" & vbTab & "K01" & vbTab & "h2" & vbTab & "h3" & vbTab & "h4" & vbTab & "h5",
                      "NOTHING" & vbTab & vbTab & "A1" & vbTab & "Item A" & vbTab & "a3" & vbTab & "a4" & New String(CChar(vbTab), 5),
                      "NOTHING" & vbTab & vbTab & "B1" & vbTab & "Item B" & vbTab & "b3" & vbTab & "b4" & New String(CChar(vbTab), 5)},
                     File.ReadAllLines(root & "/K01/TOC/index.txt"))
        Assert.Contains("ｴﾗｰはありませんでした。", File.ReadAllText(root & "/Err.txt", Encoding.GetEncoding("Shift_JIS")))
        Dim shown As String() = Nothing
        ' Reopening the dialog with no input shows the workbook and SRC paths from the last
        ' conversion.
        User.UseDialog(Of frmCampaign)(Function(main) main.mnuToolsCampaign,
                                       Sub(form)
                                           shown = {form.txtExcelFile.Text, form.txtSRC.Text}
                                           form.btnEnd.PerformClick()
                                       End Sub)
        Assert.Equal({root & "/campaign.xlsx", root}, shown)
    End Sub

    <Fact>
    Public Sub MissingSheetEmptyIndexAndAnItemNameLeavingThePLFolderAreLogged()
        Dim root = User.NewFolder()
        Dim log = Function() File.ReadAllText(root & "/Err.txt", Encoding.GetEncoding("Shift_JIS"))
        ' The workbook has an INDEX sheet but no PL sheet.
        WriteWorkbook(root & "/nopl.xlsx", Sheet("INDEX", {"K01"}))
        Convert(root & "/nopl.xlsx", root)
        Assert.Contains("ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙに PLｼｰﾄ がありませんでした。", log())

        ' An INDEX sheet whose only cell is empty counts as having no data.
        WriteWorkbook(root & "/empty.xlsx", Sheet("INDEX", {""}), Sheet("PL", PLRow("A1", "P-1")))
        Convert(root & "/empty.xlsx", root)
        Assert.Contains("INDEXｼｰﾄにﾃﾞｰﾀが存在しない為、indexﾌｧｲﾙが作成できませんでした。", log())

        ' Item "../../x" would resolve outside the PL folder. It is logged and skipped, while A1
        ' in the same workbook is still written.
        WriteWorkbook(root & "/escape.xlsx", Sheet("INDEX", {"K01"}, {"../../x"}, {"A1"}), Sheet("PL", PLRow("../../x", "P-1"), PLRow("A1", "P-2")))
        Convert(root & "/escape.xlsx", root)
        Assert.Contains("../../x はﾌｧｲﾙ名として使用できない為、作成できませんでした。", log())
        Assert.False(File.Exists(root & "/x.txt"))
        Assert.True(File.Exists(root & "/K01/PL/A1.txt"))
    End Sub

    <Fact>
    Public Sub AnEmptyOrMissingWorkbookPathIsRefused()
        Dim root = User.NewFolder()
        ' A path made only of spaces counts as unset.
        Assert.Equal({"ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙが設定されていません。設定してください。"}, Convert(" ", root))
        Assert.Equal({"ｷｬﾝﾍﾟｰﾝExcelﾌﾞｯｸﾌｧｲﾙが存在しません。設定してください。"}, Convert(root & "/none.xlsx", root))
        ' Neither refusal writes a log.
        Assert.False(File.Exists(root & "/Err.txt"))
    End Sub
End Class
