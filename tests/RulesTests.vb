''' <summary>The shared rules in basJalvotec that the jobs rest on.</summary>
Public Class RulesTests

    <Fact>
    Public Sub SetQtyNamesOneSetInTheSingularAndRejectsATextCount()
        Dim shown As String = "", qty As String = ""
        ' "1SET" is shown as "1 SET" with quantity 1. A plain number passes through unchanged, and
        ' a text count fails the numeric conversion.
        SetQty("1SET", shown, qty)
        Assert.Equal({"1 SET", "1"}, {shown, qty})
        SetQty("4", shown, qty)
        Assert.Equal({"4", "4"}, {shown, qty})
        Assert.Throws(Of InvalidCastException)(Sub() SetQty("A SET", shown, qty))
    End Sub

    <Fact>
    Public Sub AnOHWorkbookNameWithoutThreePartsGivesNoBook()
        ' The fourth part, Unit, is ignored, and the language EN comes from the book ID. A name
        ' with only two parts leaves all four fields empty.
        Dim book = GetBookInfoFromOHMExcelFile("/lists/OH01EN_M100_Pump_Unit.xlsx")
        Assert.Equal({"OH01EN", "M100", "Pump", "EN"}, {book.BookID, book.LinkModel, book.BookTitle, book.Language})
        book = GetBookInfoFromOHMExcelFile("/lists/OH01EN_M100.xlsx")
        Assert.Equal({"", "", "", ""}, {book.BookID, book.LinkModel, book.BookTitle, book.Language})
    End Sub

    <Fact>
    Public Sub ArrangeMessagePutsHeaderPrefixedMessagesAndFooterInOrder()
        Dim messages As Msgs
        AddMessage(messages, "0", MsgBoxStyle.Critical, "a")
        AddMessage(messages, "0", MsgBoxStyle.Information, "b")
        ' Style 10000 is neither Critical nor Information, so "c" gets no prefix.
        AddMessage(messages, "0", 10000, "c")
        ' Code "x" is refused with a nonzero result, and "d" never reaches the lines.
        Assert.NotEqual(0, AddMessage(messages, "x", MsgBoxStyle.Critical, "d"))
        Dim lines() As String = Nothing
        Assert.Equal(0, ArrangeMessage(messages, {"head"}, {"foot"}, lines))
        ' Each prefix is joined to its text by ChrW(12288), the full-width ideographic space.
        Assert.Equal({"head", "警告！" & ChrW(12288) & "a", "情報！" & ChrW(12288) & "b", "c", "foot"}, lines)
    End Sub

    <Fact>
    Public Sub StringAndSVGHelpersKeepTheirEdgeCases()
        ' Starting past the end of "ab" gives an empty string rather than an error.
        Assert.Equal("", VBStrings.MidB("ab", 3))
        Dim items() As String = Nothing
        ' A leading comma yields an empty first item.
        CtlDQ(",a", 1, items)
        Assert.Equal({"", "a"}, items)
        Dim tag As String = "", first, last, err As Integer
        ' The DOCTYPE line is passed over, and the svg tag comes back without its leading spaces
        ' and with error 0.
        GetSVGTagRec({"<!DOCTYPE svg PUBLIC ""x"">", "  <svg width=""1"">"}, tag, first, last, err)
        Assert.Equal({"<svg width=""1"">", "0"}, {tag, CStr(err)})
        Dim rec = "<svg style=""font:bold"" xmlns:graph=""&ns_graphs;"">"
        ' The xmlns:graph attribute is cut along with everything after it, including the closing
        ' bracket, and a trailing space is left.
        DelSVGgraphAtr(rec)
        Assert.Equal("<svg style=""font:bold"" ", rec)
    End Sub

    <Fact>
    Public Sub AFailedTransformIsReportedAndFoldersAreMadeWithTheirParents()
        Dim root = User.NewFolder()
        Dim missing = root & "/none.xml", xsl = AppDomain.CurrentDomain.BaseDirectory & "JA_KATOMMMain.xsl", out = root & "/out.html", param = ""
        ' Both loaders return nonzero when the input XML does not exist.
        Assert.NotEqual(0, LoadMSXSL2(missing, xsl, out, param, param, param))
        Assert.NotEqual(0, LoadMSXSL4(missing, xsl, out, param, param, param))
        Using form As New frmCreateMainHTML
            ' The parent folder "a" is made along with "b", and a second call on an existing
            ' folder still returns 0.
            Assert.Equal(0, form.CreateFolder(root & "/a/b"))
            Assert.Equal(0, form.CreateFolder(root & "/a/b"))
        End Using
        Assert.True(Directory.Exists(root & "/a/b"))
    End Sub
End Class
