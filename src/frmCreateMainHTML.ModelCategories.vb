' Validates an Excel sheet of model data and turns its category columns into XML. Data rows start
' at row 2 and end at the first row whose trimmed column 1 is empty. CheckDataExists scans every
' row and reports each missing or malformed field through AddMessage into Errs. AddCategoryNode
' reads the same rows to add a Category element of CategoryItem entries to mInstanceIndex and to
' list the category ids in wCategories. Both return 0 on success and -1 on any reported problem or
' caught exception.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Xml


Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 only when every data row passes every check. It does not stop at the first
    ''' failure, so one run reports all problems, each as its own message ending with the sheet row
    ''' number.
    ''' </summary>
    Private Function CheckDataExists(ByVal xlsSheet As Excel.Worksheet) As Integer
        Dim xlsLineNo As Integer
        Dim x As Long
        Dim errsts As Integer
        Dim tokenstr As String

        Try
            ' errsts is only ever set to -1 and never reset, so one bad cell on any row makes the
            ' whole result -1.
            errsts = 0
            With xlsSheet
                ' Row 1 is treated as a header. Because the loop ends at the first blank column-1
                ' cell, rows below such a gap are never checked.
                xlsLineNo = 2

                Do While Len(Trim(.Cells(xlsLineNo, 1).text)) <> 0
                    If Len(Trim(.Cells(xlsLineNo, 1).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｶﾃｺﾞﾘｰIDが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    Else
                        ' Trim has already removed leading and trailing spaces, so only inner
                        ' spaces get here, e.g. " AB 1 " becomes "AB 1" and is reported. When a
                        ' space is found, the character loop is skipped, giving one message for
                        ' that cell.
                        If InStr(Trim(.Cells(xlsLineNo, 1).Text), " ") > 0 Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｶﾃｺﾞﾘｰIDにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                            errsts = -1
                        Else
                            tokenstr = Trim(.Cells(xlsLineNo, 1).Text)
                            ' Each character outside ASCII letters, digits, hyphen and underscore
                            ' adds a separate message. For example, "A#B$" yields two messages for
                            ' the same row. The leading hyphen inside the brackets is a literal,
                            ' and full-width characters fail the pattern.
                            For x = 1 To Len(tokenstr)
                                If Not Mid(tokenstr, x, 1) Like "[-0-9A-Za-z_]" Then
                                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｶﾃｺﾞﾘｰIDに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                                    errsts = -1
                                End If
                            Next
                        End If
                    End If

                    ' The three language texts in columns 2 to 4 only have to be non-blank; no
                    ' character rule applies to them.
                    If Len(Trim(.Cells(xlsLineNo, 2).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｺﾝﾃﾝﾂ和文が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 3).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｺﾝﾃﾝﾂ英文が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 4).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｺﾝﾃﾝﾂ中文が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If

                    ' Column 5 goes through the same blank, inner-space and character checks as
                    ' column 1.
                    If Len(Trim(.Cells(xlsLineNo, 5).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｼﾘｰｽﾞIDが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    Else
                        If InStr(Trim(.Cells(xlsLineNo, 5).Text), " ") > 0 Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｼﾘｰｽﾞIDにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                            errsts = -1
                        Else
                            tokenstr = Trim(.Cells(xlsLineNo, 5).Text)
                            For x = 1 To Len(tokenstr)
                                If Not Mid(tokenstr, x, 1) Like "[-0-9A-Za-z_]" Then
                                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｼﾘｰｽﾞIDに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                                    errsts = -1
                                End If
                            Next
                        End If
                    End If

                    ' Column 9 gets the same three-step check, followed by presence checks on its
                    ' three language columns 10 to 12.
                    If Len(Trim(.Cells(xlsLineNo, 9).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種ｺｰﾄﾞが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    Else
                        If InStr(Trim(.Cells(xlsLineNo, 9).Text), " ") > 0 Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種ｺｰﾄﾞにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                            errsts = -1
                        Else
                            tokenstr = Trim(.Cells(xlsLineNo, 9).Text)
                            For x = 1 To Len(tokenstr)
                                If Not Mid(tokenstr, x, 1) Like "[-0-9A-Za-z_]" Then
                                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種ｺｰﾄﾞに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                                    errsts = -1
                                End If
                            Next
                        End If
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 10).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種（日本語）が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 11).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種（英語）が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 12).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "機種（中国語）が未設定です。" & xlsLineNo & "行目")
                        errsts = -1
                    End If

                    ' Column 13 gets the same three-step check.
                    If Len(Trim(.Cells(xlsLineNo, 13).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "図書ｺｰﾄﾞが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    Else
                        If InStr(Trim(.Cells(xlsLineNo, 13).Text), " ") > 0 Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "図書ｺｰﾄﾞにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                            errsts = -1
                        Else
                            tokenstr = Trim(.Cells(xlsLineNo, 13).Text)
                            For x = 1 To Len(tokenstr)
                                If Not Mid(tokenstr, x, 1) Like "[-0-9A-Za-z_]" Then
                                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "図書ｺｰﾄﾞに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                                    errsts = -1
                                End If
                            Next
                        End If
                    End If

                    ' Column 21 is checked before columns 18 to 20, so its messages come first for
                    ' each row.
                    If Len(Trim(.Cells(xlsLineNo, 21).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "Derived Books(aftamaﾌﾞｯｸｺｰﾄﾞ)が未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    Else
                        If InStr(Trim(.Cells(xlsLineNo, 21).Text), " ") > 0 Then
                            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "Derived Books(aftamaﾌﾞｯｸｺｰﾄﾞ)にｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                            errsts = -1
                        Else
                            tokenstr = Trim(.Cells(xlsLineNo, 21).Text)
                            For x = 1 To Len(tokenstr)
                                If Not Mid(tokenstr, x, 1) Like "[-0-9A-Za-z_]" Then
                                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "Derived Books(aftamaﾌﾞｯｸｺｰﾄﾞ)に使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                                    errsts = -1
                                End If
                            Next
                        End If
                    End If


                    ' Columns 18 to 20 are only required to be non-blank. Their messages mention
                    ' just the main HTML, not the index XML.
                    If Len(Trim(.Cells(xlsLineNo, 18).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "仕様(和文)が未設定です。ﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 19).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "仕様(英文)が未設定です。ﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    If Len(Trim(.Cells(xlsLineNo, 20).Text)) = 0 Then
                        Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "仕様(中文)が未設定です。ﾒｲﾝHTMLが作成できません。" & xlsLineNo & "行目")
                        errsts = -1
                    End If
                    xlsLineNo = xlsLineNo + 1
                Loop
                ' xlsLineNo is still 2 only when the loop never ran, so this fires exactly when
                ' row 2 has no column-1 value. The second condition reads that same cell again.
                If xlsLineNo = 2 And Len(Trim(.Cells(xlsLineNo, 1).text)) = 0 Then
                    Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "先頭行にﾃﾞｰﾀが存在しないか、もしくは全ﾃﾞｰﾀが存在していないようです。")
                    errsts = -1
                End If
            End With
            CheckDataExists = errsts
        Catch ex As Exception
            ' Any exception, such as a failed cell read, is reported with the function name, and
            ' -1 is returned regardless of errsts.
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "CheckDataExists:" & ex.Message & "処理を終了します。")
            CheckDataExists = -1
        End Try
    End Function
    ''' <summary>
    ''' Appends one CategoryItem per run of equal category ids, plus a fixed NEWS item, under a new
    ''' Category element in mInstanceIndex. Each distinct id is also appended to wCategories, which
    ''' is passed ByRef so the caller sees the grown array and Length.
    ''' </summary>
    Private Function AddCategoryNode(ByVal xlsSheet As Excel.Worksheet, ByRef wCategories As Items) As Integer
        Dim nodeRoot As XmlNode
        Dim xmlNod As XmlNode
        Dim attrCategoryId As XmlAttribute
        Dim xlsLineNo As Integer
        Dim wOld As String

        Try
            ' The Category element stays detached while it is filled and is attached to the
            ' document element only after the NEWS item is added.
            nodeRoot = mInstanceIndex.CreateElement("Category")

            With xlsSheet
                xlsLineNo = 2
                wOld = ""
                Do While Len(Trim(.Cells(xlsLineNo, 1).Text)) <> 0
                    ' Each row is compared only with the previous group's value, so only adjacent
                    ' repeats merge. For example, rows A, A, B, A give three items (A, B, A) and
                    ' three wCategories entries. The comparison is on narrowed text before
                    ' upper-casing, so "ab" and "AB" start separate groups.
                    If StrConv(Trim(.Cells(xlsLineNo, 1).Text), VbStrConv.Narrow) <> wOld Then
                        wOld = StrConv(Trim(.Cells(xlsLineNo, 1).Text), VbStrConv.Narrow)
                        ' ReDim Preserve sets the upper bound to the current Length, making room
                        ' for exactly one new slot. For example, Length 0 gives Item(0), the value
                        ' is stored there, and Length becomes 1.
                        ReDim Preserve wCategories.Item(wCategories.Length)
                        wCategories.Item(wCategories.Length) = wOld
                        wCategories.Length = wCategories.Length + 1

                        xmlNod = mInstanceIndex.CreateElement("CategoryItem")
                        attrCategoryId = mInstanceIndex.CreateAttribute("id_c")
                        ' The id_c value is converted to narrow width and upper case, as the
                        ' ChapterItem id_c is, and has spaces replaced by underscores.
                        attrCategoryId.Value = Replace(StrConv(Trim(.Cells(xlsLineNo, 1).Text), VbStrConv.Narrow Or VbStrConv.Uppercase), " ", "_")
                        xmlNod.Attributes.SetNamedItem(attrCategoryId)
                        attrCategoryId = mInstanceIndex.CreateAttribute("JP_CATEGORY")
                        ' The language names come from the first row of each group and use the raw
                        ' cell text, without Trim or width conversion.
                        attrCategoryId.Value = .Cells(xlsLineNo, 2).Text
                        xmlNod.Attributes.SetNamedItem(attrCategoryId)
                        attrCategoryId = mInstanceIndex.CreateAttribute("EN_CATEGORY")
                        attrCategoryId.Value = .Cells(xlsLineNo, 3).Text
                        xmlNod.Attributes.SetNamedItem(attrCategoryId)
                        attrCategoryId = mInstanceIndex.CreateAttribute("ZH_CATEGORY")
                        attrCategoryId.Value = .Cells(xlsLineNo, 4).Text
                        xmlNod.Attributes.SetNamedItem(attrCategoryId)

                        xmlNod = nodeRoot.AppendChild(xmlNod)
                    End If
                    xlsLineNo = xlsLineNo + 1
                Loop
                ' The NEWS item is always appended last, even when the sheet has no rows. Its id
                ' is not added to wCategories.
                xmlNod = mInstanceIndex.CreateElement("CategoryItem")
                attrCategoryId = mInstanceIndex.CreateAttribute("id_c")
                attrCategoryId.Value = "NEWS"
                xmlNod.Attributes.SetNamedItem(attrCategoryId)
                attrCategoryId = mInstanceIndex.CreateAttribute("JP_CATEGORY")
                attrCategoryId.Value = "ﾆｭｰｽ"
                xmlNod.Attributes.SetNamedItem(attrCategoryId)
                attrCategoryId = mInstanceIndex.CreateAttribute("EN_CATEGORY")
                attrCategoryId.Value = "NEWS"
                xmlNod.Attributes.SetNamedItem(attrCategoryId)
                attrCategoryId = mInstanceIndex.CreateAttribute("ZH_CATEGORY")
                attrCategoryId.Value = "NEWS"
                xmlNod.Attributes.SetNamedItem(attrCategoryId)
                xmlNod = nodeRoot.AppendChild(xmlNod)

                nodeRoot = mInstanceIndex.DocumentElement.AppendChild(nodeRoot)

            End With
            ' When there were no data rows, the Category element holding only NEWS has already
            ' been attached to the document before -1 is returned.
            If xlsLineNo = 2 Then
                Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNode:Excelﾌｧｲﾙにﾃﾞｰﾀが存在しないようです。処理を終了します。")
                AddCategoryNode = -1
            Else
                AddCategoryNode = 0
            End If
        Catch ex As Exception
            ' Any exception, for example from the COM cell reads or the XML calls, is reported
            ' with the function name and gives -1. Nodes appended before the failure stay in
            ' place.
            Call AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNode:" & ex.Message & "処理を終了します。")
            AddCategoryNode = -1
        End Try
    End Function
End Class
