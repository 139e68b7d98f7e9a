''' <summary>The shared rules in basJalvotec that the jobs rest on.</summary>
Public Class RulesTests

    <Fact>
    Public Sub SetQtyNamesOneSetInTheSingularAndRejectsATextCount()
        Dim shown As String = "", qty As String = ""
        SetQty("1SET", shown, qty)
        Assert.Equal({"1 SET", "1"}, {shown, qty})
        SetQty("4", shown, qty)
        Assert.Equal({"4", "4"}, {shown, qty})
        Assert.Throws(Of InvalidCastException)(Sub() SetQty("A SET", shown, qty))
    End Sub

    <Fact>
    Public Sub AnOHWorkbookNameWithoutThreePartsGivesNoBook()
        Dim book = GetBookInfoFromOHMExcelFile("/lists/OH01EN_M100_Pump_Unit.xlsx")
        Assert.Equal({"OH01EN", "M100", "Pump", "EN"}, {book.BookID, book.LinkModel, book.BookTitle, book.Langueage})
        book = GetBookInfoFromOHMExcelFile("/lists/OH01EN_M100.xlsx")
        Assert.Equal({"", "", "", ""}, {book.BookID, book.LinkModel, book.BookTitle, book.Langueage})
    End Sub

    <Fact>
    Public Sub ArrangeMessagePutsHeaderPrefixedMessagesAndFooterInOrder()
        Dim messages As Msgs
        AddMessage(messages, "0", MsgBoxStyle.Critical, "a")
        AddMessage(messages, "0", MsgBoxStyle.Information, "b")
        AddMessage(messages, "0", 10000, "c")
        Assert.NotEqual(0, AddMessage(messages, "x", MsgBoxStyle.Critical, "d"))
        Dim lines() As String = Nothing
        Assert.Equal(0, ArrangeMessage(messages, {"head"}, {"foot"}, lines))
        Assert.Equal({"head", "警告！" & ChrW(12288) & "a", "情報！" & ChrW(12288) & "b", "c", "foot"}, lines)
    End Sub
End Class
