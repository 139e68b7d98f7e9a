' Checks rows of an Excel worksheet, then turns them into CategoryItem elements in two XML
' documents. Every method reads down from row 2 and stops at the first row whose column 1 is blank
' after trimming. CheckDataExistsOHM reports each problem through AddMessage on Errs.
' JalvotecAddCategoryNodeOHM builds a fresh Category element in mJalvotecMainIndex.
' AddCategoryNodeOHM fills the existing Category element of mInstanceIndex and also records each
' category ID in wCategories. Both builders emit one item per run of adjacent rows sharing a
' narrowed ID, so IDs that repeat apart from each other give separate items.
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failed check is reported, not just the first, so one call can add many messages. The
    ''' result is 0 when all rows pass and -1 otherwise.
    ''' </summary>
    Private Function CheckDataExistsOHM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        Try
            Dim i As Integer, l As Long, s As String
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim eOver As Integer = 0
            ws = xlsSheet
            i = 2
            ' The loop condition alone ends the data: the first row with an empty trimmed column 1
            ' is taken as the end, even if rows follow it.
            While Len(Trim(ws.Cells(i, 1).text)) <> 0
                If Len(Trim(ws.Cells(i, 1).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書ExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDが未設定です。" + _
                                        "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                    eOver = -1
                ElseIf InStr(Trim(ws.Cells(i, 1).Text), " ") > 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書ExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDにｽﾍﾟｰｽが存在します。" + _
                                        "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                    eOver = -1
                Else
                    s = Trim(ws.Cells(i, 1).Text)

                    ' Each character is matched against hyphen, ASCII digits, ASCII letters or
                    ' underscore. A message is added per bad character, so "A#B!" yields two
                    ' messages for the same row.
                    For l = 1 To Len(s)
                        If Not (Mid(s, l, 1) Like "[-0-9A-Za-z_]") Then
                            AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書ExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDに使用できない文字が存在します。" + _
                                                "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                            eOver = -1
                        End If

                    Next
                End If
                ' Columns 2 to 4 and 6 to 8 must simply be non-blank. Column 5 is not checked.
                If Len(Trim(ws.Cells(i, 2).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙのｺﾝﾃﾝﾂ和文が未設定です。" & i & "行目")
                    eOver = -1
                End If

                If Len(Trim(ws.Cells(i, 3).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙのｺﾝﾃﾝﾂ英文が未設定です。" & i & "行目")
                    eOver = -1
                End If

                If Len(Trim(ws.Cells(i, 4).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙのｺﾝﾃﾝﾂ中文が未設定です。" & i & "行目")
                    eOver = -1
                End If

                If Len(Trim(ws.Cells(i, 6).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの機種（日本語）が未設定です。" & i & "行目")
                    eOver = -1
                End If

                If Len(Trim(ws.Cells(i, 7).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの機種（英語）が未設定です。" & i & "行目")
                    eOver = -1
                End If

                If Len(Trim(ws.Cells(i, 8).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの機種（中国語）が未設定です。" & i & "行目")
                    eOver = -1
                End If

                ' Column 9 gets the same three-way check as column 1: blank, inner space, then
                ' character by character.
                If Len(Trim(ws.Cells(i, 9).Text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの図書ｺｰﾄﾞが未設定です。" + _
                                        "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                    eOver = -1
                ElseIf InStr(Trim(ws.Cells(i, 9).Text), " ") > 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの図書ｺｰﾄﾞにｽﾍﾟｰｽが存在します。" + _
                                        "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                    eOver = -1
                Else
                    s = Trim(ws.Cells(i, 9).Text)

                    For l = 1 To Len(s)
                        If Not (Mid(s, l, 1) Like "[-0-9A-Za-z_]") Then
                            AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの図書ｺｰﾄﾞに使用できない文字が存在します。" + _
                                                "Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                            eOver = -1
                        End If

                    Next
                End If
                i = i + 1
            End While


            ' This holds only when the loop never advanced, meaning row 2 already had a blank
            ' column 1.
            If i = 2 And Len(Trim(ws.Cells(i, 1).text)) = 0 Then
                AddMessage(Errs, "0", MsgBoxStyle.Critical, "分解要領書Excelﾌｧｲﾙの先頭行にﾃﾞｰﾀが存在しないか、もしくは全ﾃﾞｰﾀが存在しないかもしれません。" & _
                                    i & "行目")
                eOver = -1
            End If

            ' eOver is only ever set to -1, so any single failure anywhere makes the whole result
            ' -1.
            CheckDataExistsOHM = eOver
        Catch ex As Exception
            ' Errors raised while reading cells land here. The function name is prefixed to the
            ' message and -1 is returned.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CheckDataExistsOHM:" + ex.Message + "処理を終了します。")
            CheckDataExistsOHM = -1
        End Try


    End Function


    ''' <summary>
    ''' Builds a new Category element of CategoryItem entries and appends it to the document element
    ''' of mJalvotecMainIndex. It does this even when there are no rows, and still returns 0.
    ''' </summary>
    Private Function JalvotecAddCategoryNodeOHM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        Try
            Dim nCat As System.Xml.XmlNode
            Dim ncatitem As System.Xml.XmlNode
            Dim attrCat As System.Xml.XmlAttribute
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim i As Integer
            Dim sSubject As String
            nCat = mJalvotecMainIndex.CreateElement("Category")


            ws = xlsSheet
            i = 2
            sSubject = ""
            While Len(Trim(ws.Cells(i, 1).Text)) <> 0
                ' Only a change from the previous row's narrowed ID starts a new item. For
                ' example, IDs "AB", "AB", "CD", "AB" give three items.
                If StrConv(Trim(ws.Cells(i, 1).Text), VbStrConv.Narrow, 0) <> sSubject Then
                    sSubject = StrConv(Trim(ws.Cells(i, 1).Text), VbStrConv.Narrow, 0)
                    ncatitem = mJalvotecMainIndex.CreateElement("CategoryItem")
                    attrCat = mJalvotecMainIndex.CreateAttribute("id_c")
                    ' The trimmed ID is used as written, without narrowing or upper-casing. So
                    ' "ab" gives "abO" here but "ABO" in AddCategoryNodeOHM.
                    attrCat.Value = Trim(ws.Cells(i, 1).Text) + "O"
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mJalvotecMainIndex.CreateAttribute("JP_CATEGORY")
                    ' The category texts are taken untrimmed, and only from the first row of each
                    ' run.
                    attrCat.Value = ws.Cells(i, 2).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mJalvotecMainIndex.CreateAttribute("EN_CATEGORY")
                    attrCat.Value = ws.Cells(i, 3).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mJalvotecMainIndex.CreateAttribute("ZH_CATEGORY")
                    attrCat.Value = ws.Cells(i, 4).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)

                    ncatitem = nCat.AppendChild(ncatitem)
                End If
                i = i + 1
            End While
            ' The Category element is attached only after the loop finishes. An exception mid-loop
            ' therefore leaves the document element unchanged.
            nCat = mJalvotecMainIndex.DocumentElement.AppendChild(nCat)

            ws = Nothing
            JalvotecAddCategoryNodeOHM = 0
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "JalvotecAddCategoryNode:" + ex.Message + "処理を終了します。")
            JalvotecAddCategoryNodeOHM = -1
        End Try

    End Function

    ''' <summary>
    ''' wCategories is extended in place, so IDs already in it are kept and new ones are added after
    ''' them.
    ''' </summary>
    Private Function AddCategoryNodeOHM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet, ByRef wCategories As Items) As Integer
        Try
            Dim nCat As System.Xml.XmlNode
            Dim ncatitem As System.Xml.XmlNode
            Dim attrCat As System.Xml.XmlAttribute
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim i As Integer
            Dim sSubject As String

            ' The first child named Category is reused. If none exists, nCat stays Nothing, the
            ' first append raises, and the Catch returns -1.
            If mInstanceIndex.DocumentElement.ChildNodes.Count > 0 Then

                For Each n As System.Xml.XmlNode In mInstanceIndex.DocumentElement.ChildNodes
                    If n.Name = "Category" Then
                        nCat = n
                        Exit For
                    End If
                Next

            End If

            ws = xlsSheet
            i = 2
            sSubject = ""
            While Len(Trim(ws.Cells(i, 1).Text)) <> 0
                If StrConv(Trim(ws.Cells(i, 1).Text), VbStrConv.Narrow, 0) <> sSubject Then
                    sSubject = StrConv(Trim(ws.Cells(i, 1).Text), VbStrConv.Narrow, 0)
                    ' The upper bound is set to the current Length, which opens exactly one new
                    ' slot at index Length. For example, Length 0 gives Item(0), then Length
                    ' becomes 1.
                    ReDim Preserve wCategories.Item(wCategories.Length)
                    ' The list entry keeps the narrowed ID with its case and spaces. So "a 01" is
                    ' stored as "a 01O" here, while its id_c becomes "A_01O".
                    wCategories.Item(wCategories.Length) = sSubject + "O"
                    wCategories.Length = wCategories.Length + 1
                    ncatitem = mInstanceIndex.CreateElement("CategoryItem")
                    attrCat = mInstanceIndex.CreateAttribute("id_c")
                    ' The ID is narrowed to half-width and upper case, as the ChapterItem id_c is,
                    ' and its spaces become underscores before "O" is added. For example, "a 01"
                    ' gives "A_01O".
                    attrCat.Value = Replace(StrConv(Trim(ws.Cells(i, 1).Text), VbStrConv.Narrow Or VbStrConv.Uppercase, 0), " ", "_") + "O"
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mInstanceIndex.CreateAttribute("JP_CATEGORY")
                    attrCat.Value = ws.Cells(i, 2).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mInstanceIndex.CreateAttribute("EN_CATEGORY")
                    attrCat.Value = ws.Cells(i, 3).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)
                    attrCat = mInstanceIndex.CreateAttribute("ZH_CATEGORY")
                    attrCat.Value = ws.Cells(i, 4).Text
                    ncatitem.Attributes.SetNamedItem(attrCat)

                    ' The item goes under the existing Category found above, after any items that
                    ' were already there.
                    ncatitem = nCat.AppendChild(ncatitem)
                End If
                i = i + 1
            End While

            ws = Nothing

            ' Reaching here with i still 2 means no data row was read, so nothing was appended and
            ' -1 is returned.
            If i = 2 Then
                AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNodeOHM:Excelﾌｧｲﾙにﾃﾞｰﾀが存在しないようです。処理を終了します。")
                AddCategoryNodeOHM = -1
                Exit Function
            End If

            AddCategoryNodeOHM = 0
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNodeOHM:" + ex.Message + "処理を終了します。")
            AddCategoryNodeOHM = -1
        End Try
    End Function
End Class
