' Builds the maintenance-manual part of the index XML held in mInstanceIndex from an Excel sheet
' whose data starts at row 2 and ends at the first row with an empty column 1. CheckDataExistsMM
' checks the required columns and logs each problem through AddMessage into Errs.
' AddCategoryNodeMM adds one CategoryItem under the document's existing Category element for each
' run of rows sharing a column 1 ID, and also collects those IDs into the caller's Items list.
' AddChapterNodesMM adds a Section holding one Chapter per run and one ChapterItem per row with a
' column 9 code. Both id_c values are the uppercased ID plus "MM", which ties items to categories,
' and each function returns 0 on success or -1 after logging.
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Returns 0 when every data row passes and -1 otherwise. It does not stop at the first
    ''' problem, so one run logs every bad cell of every row, and each message ends with the row
    ''' number.
    ''' </summary>
    Private Function CheckDataExistsMM(xlsSheet As Excel.Worksheet) As Integer
        '****************************************************************
        'MM-xlsファイル内必須ｶﾗﾑに設定がされているか確認
        'Date: 2016/4/7
        '**************************************************************** 
        Try

            Dim j As Long 'new
            CheckDataExistsMM = 0
            With xlsSheet
                Dim i As Integer

                i = 2
                ' Rows are read from 2 down to the first row whose trimmed column 1 is empty, the
                ' same end rule the two node-building functions use, so a blank column 1 cuts off
                ' every row below it.
                Do Until VB.Len(Trim(.cells(i, 1).text)) = 0
                    If VB.Len(Trim(.cells(i, 1).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                        CheckDataExistsMM = -1
                    Else
                        ' An ID that passes is made only of ASCII letters, digits, hyphen and
                        ' underscore. "AB-1_c" passes, "AB 1" logs only the space message, and
                        ' "AB.1" logs the character message once for each bad character.
                        If InStr(Trim(.cells(i, 1).Text), " ") > 0 Then
                            AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                            CheckDataExistsMM = -1
                        Else
                            Dim sWork As String     'new
                            sWork = Trim(.cells(i, 1).Text)
                            For j = 1 To VB.Len(sWork)
                                ' Like tests one character against the bracket class; the leading
                                ' hyphen is a literal, not a range.
                                If Not Mid$(sWork, j, 1) Like "[-0-9A-Za-z_]" Then
                                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｶﾃｺﾞﾘｰIDに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                                    CheckDataExistsMM = -1
                                End If
                            Next j
                        End If
                    End If


                    ' Columns 2 to 4 and 6 to 8 only need to be non-blank, and column 5 is not
                    ' checked at all.
                    If VB.Len(Trim(.cells(i, 2).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｺﾝﾃﾝﾂ和文が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    If VB.Len(Trim(.cells(i, 3).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｺﾝﾃﾝﾂ英文が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    If VB.Len(Trim(.cells(i, 4).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙのｺﾝﾃﾝﾂ中文が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    If VB.Len(Trim(.cells(i, 6).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの機種（日本語）が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    If VB.Len(Trim(.cells(i, 7).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの機種（英語）が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    If VB.Len(Trim(.cells(i, 8).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの機種（中国語）が未設定です。" & i & "行目")
                        CheckDataExistsMM = -1
                    End If

                    ' Column 9 gets the same space and character rules as column 1;
                    ' AddChapterNodesMM copies it into id_b and cuts its last two characters for
                    ' the item titles.
                    If VB.Len(Trim(.cells(i, 9).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの図書ｺｰﾄﾞが未設定です。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                        CheckDataExistsMM = -1
                    Else
                        If InStr(Trim(.cells(i, 9).Text), " ") > 0 Then
                            AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの図書ｺｰﾄﾞにｽﾍﾟｰｽが存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                            CheckDataExistsMM = -1
                        Else
                            Dim sWork As String     'new
                            sWork = Trim(.cells(i, 9).Text)
                            For j = 1 To VB.Len(sWork)
                                If Not Mid$(sWork, j, 1) Like "[-0-9A-Za-z_]" Then
                                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの図書ｺｰﾄﾞに使用できない文字が存在します。Insctance@INDEX.xmlﾌｧｲﾙ及びﾒｲﾝHTMLが作成できません。" & i & "行目")
                                    CheckDataExistsMM = -1
                                End If
                            Next j
                        End If
                    End If
                    i = i + 1
                Loop
                ' i is still 2 only when row 2 already had an empty column 1, meaning the sheet
                ' has no data rows, so the row number in this message is always 2.
                If i = 2 And VB.Len(Trim(.cells(i, 1).text)) = 0 Then
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "整備ﾏﾆｭｱﾙExcelﾌｧｲﾙの先頭行にﾃﾞｰﾀが存在しないか、もしくは全ﾃﾞｰﾀが存在しないかもしれません。" & i & "行目")
                    CheckDataExistsMM = -1
                End If
            End With
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CheckDataExistsMM:" & ex.Message & "処理を終了します。")
            CheckDataExistsMM = -1
        End Try
    End Function


    ''' <summary>
    ''' Adds one CategoryItem per run of consecutive rows with the same column 1 ID, so an ID that
    ''' returns after a different one yields a second item. wCategories is passed ByRef and extended
    ''' in place, and its Length counts the filled entries.
    ''' </summary>
    Private Function AddCategoryNodeMM(xlsSheet As Excel.Worksheet, ByRef wCategories As basJalvotec.Items) As Integer
        Try

            Dim subNode, tmpNode As XmlNode
            Dim subNodeAttr As XmlAttribute

            Dim nodCn As XmlNode '&&1.2.2
            ' tmpNode becomes the first child of the root named Category. If there is none, it
            ' stays Nothing, the first AppendChild below throws, and the Catch returns -1.
            If mInstanceIndex.DocumentElement.ChildNodes.Count > 0 Then '&&1.2.2
                For Each nodCn In mInstanceIndex.DocumentElement.ChildNodes '&&1.2.2
                    If nodCn.Name = "Category" Then '&&1.2.2
                        tmpNode = nodCn '&&1.2.2
                        Exit For '&&1.2.2
                    End If '&&1.2.2
                Next
            End If '&&1.2.2
            Dim i As Integer
            With xlsSheet
                Dim wCtg As String
                i = 2
                wCtg = ""
                Do Until VB.Len(Trim(.cells(i, 1).Text)) = 0
                    ' Runs are compared on the narrow (half-width) form of the trimmed ID, so
                    ' full-width and half-width spellings of the same ID count as one run.
                    If VB.StrConv(Trim(.cells(i, 1).Text), VbStrConv.Narrow) <> wCtg Then
                        wCtg = VB.StrConv(Trim(.cells(i, 1).Text), VbStrConv.Narrow)
                        'カテゴリー一覧表示に使用する配列に格納
                        ReDim Preserve wCategories.Item(wCategories.Length)
                        ' ReDim Preserve grows the array up to index Length, the new slot takes
                        ' the narrow but not uppercased ID plus "M", and Length then moves past
                        ' it. With Length 3, "eng" goes to Item(3) as "engM" and Length becomes 4.
                        wCategories.Item(wCategories.Length) = wCtg & "M"
                        wCategories.Length = wCategories.Length + 1
                        subNode = mInstanceIndex.CreateElement("CategoryItem")
                        subNodeAttr = mInstanceIndex.CreateAttribute("id_c")
                        ' Spaces become underscores, the ID is uppercased as the ChapterItem id_c is
                        ' and "MM" is appended, so "eng" gives "ENGMM".
                        subNodeAttr.Value = Replace(VB.StrConv(Trim(.cells(i, 1).Text), VbStrConv.Narrow Or VbStrConv.Uppercase), " ", "_") & "MM"
                        subNode.Attributes.SetNamedItem(subNodeAttr)
                        subNodeAttr = mInstanceIndex.CreateAttribute("JP_CATEGORY")
                        subNodeAttr.Value = .cells(i, 2).Text
                        subNode.Attributes.SetNamedItem(subNodeAttr)
                        subNodeAttr = mInstanceIndex.CreateAttribute("EN_CATEGORY")
                        subNodeAttr.Value = .cells(i, 3).Text
                        subNode.Attributes.SetNamedItem(subNodeAttr)
                        subNodeAttr = mInstanceIndex.CreateAttribute("ZH_CATEGORY")
                        subNodeAttr.Value = .cells(i, 4).Text
                        subNode.Attributes.SetNamedItem(subNodeAttr)
                        ' CategoryItem nodes are appended in sheet order, after any children the
                        ' Category element already holds.
                        subNode = tmpNode.AppendChild(subNode)
                    End If
                    i = i + 1
                Loop
            End With
            ' i is still 2 only if row 2 had no ID, so no CategoryItem was added.
            If i = 2 Then
                AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNodeMM:Excelﾌｧｲﾙにﾃﾞｰﾀが存在しないようです。処理を終了します。")
                AddCategoryNodeMM = -1
                Exit Function
            End If

            AddCategoryNodeMM = 0
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddCategoryNodeMM:" & ex.Message & "処理を終了します。")
            AddCategoryNodeMM = -1
        End Try
    End Function


    ''' <summary>
    ''' Builds a Section element and fills it with Chapter elements, one per run of consecutive rows
    ''' sharing a column 1 ID. Each Chapter holds a ChapterItem for every row of its run whose
    ''' column 9 is non-blank. A Chapter is finished and appended to the Section when the next run
    ''' starts, and the last one after the loop.
    ''' </summary>
    Private Function AddChapterNodesMM(xlsSheet As Excel.Worksheet) As Integer


        Dim subNode, tmpNode, tmpNode2 As XmlNode
        Dim subNodeAttr As XmlAttribute

        Try
            'Section
            subNode = mInstanceIndex.CreateElement("Section") '&&1.2
            subNodeAttr = mInstanceIndex.CreateAttribute("title") '&&1.2
            subNodeAttr.Value = "整備要領書" '&&1.2
            subNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2
            subNodeAttr = mInstanceIndex.CreateAttribute("en_title") '&&1.2
            subNodeAttr.Value = "Service Manual" '&&1.2
            subNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2
            ' The Section is appended to the root here and again once zh_title is set; appending a
            ' node that is already the root's last child leaves it in place.
            subNode = mInstanceIndex.DocumentElement.AppendChild(subNode) '&&1.2
            subNodeAttr = mInstanceIndex.CreateAttribute("zh_title") '&&1.2
            subNodeAttr.Value = "服务手册" '&&1.2
            subNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2
            subNode = mInstanceIndex.DocumentElement.AppendChild(subNode) '&&1.2

            'Chapter
            With xlsSheet '&&1.2
                Dim i As Integer
                Dim wCtg As String '&&1.0.6

                i = 2 '&&1.2
                wCtg = "" '&&1.2
                '                                                                                    【2016/4/5】ここから
                Dim wJalvotecBookCnt As Integer     'new
                ' wJalvotecBookCnt starts at 0 and counts the ChapterItems of the open Chapter.
                ' tmpNode2 is the open Chapter, and tmpNode is the last ChapterItem added to it,
                ' or Nothing when it has none.
                Do Until VB.Len(Trim(.cells(i, 1).Text)) = 0
                    '                                                                                    【2016/4/6】ここまで

                    If VB.Trim(.cells(i, 1).Text) <> wCtg Then '&&1.2
                        ' Closing the previous Chapter: it gets JalvotecBookCnt only if it holds
                        ' an item, so a run without column 9 codes has no such attribute, and two
                        ' items give "3".
                        If tmpNode2 IsNot Nothing Then
                            If tmpNode IsNot Nothing Then '&&1.2
                                subNodeAttr = mInstanceIndex.CreateAttribute("JalvotecBookCnt")
                                subNodeAttr.Value = wJalvotecBookCnt + 1
                                tmpNode2.Attributes.SetNamedItem(subNodeAttr)
                                tmpNode = Nothing
                            End If '&&1.2
                            ' subNode is still the Section here, since the loop assigns only
                            ' tmpNode and tmpNode2.
                            subNode.AppendChild(tmpNode2) '&&1.2',1.2.2
                            tmpNode2 = Nothing
                            wCtg = ""   'add ctg set
                        End If
                        wCtg = Trim(.cells(i, 1).Text) '&&1.2
                        ' Chapter titles come from columns 2 to 4 of the first row of the run;
                        ' later rows of the same run only add items.
                        tmpNode2 = mInstanceIndex.CreateElement("Chapter") '&&1.2
                        'JP_CHAPTER
                        subNodeAttr = mInstanceIndex.CreateAttribute("title") '&&1.2
                        subNodeAttr.Value = .cells(i, 2).Text '&&1.2
                        tmpNode2.Attributes.SetNamedItem(subNodeAttr) '&&1.2
                        'EN_CHAPTER
                        subNodeAttr = mInstanceIndex.CreateAttribute("en_title") '&&1.2
                        subNodeAttr.Value = .cells(i, 3).Text '&&1.2
                        tmpNode2.Attributes.SetNamedItem(subNodeAttr) '&&1.2
                        'ZH_CHAPTER
                        subNodeAttr = mInstanceIndex.CreateAttribute("zh_title") '&&1.2
                        subNodeAttr.Value = .cells(i, 4).Text '&&1.2
                        tmpNode2.Attributes.SetNamedItem(subNodeAttr) '&&1.2
                        '                                                                                    【2016/4/5】ここから
                        wJalvotecBookCnt = 0    'add
                        '                                                                                    【2016/4/6】ここまで
                    End If '&&1.2
                    If VB.Len(Trim(.Cells(i, 9).Text)) > 0 Then '&&1.2+
                        'ChapterItem
                        tmpNode = mInstanceIndex.CreateElement("ChapterItem") '&&1.2+
                        'JP_HTML
                        subNodeAttr = mInstanceIndex.CreateAttribute("title")
                        ' The title is the trimmed column 9 code less its last two characters,
                        ' then a space and the model name from column 6, 7 or 8. Code "ABC12" with
                        ' model "X" gives "ABC X". A one-character code makes the Mid length
                        ' negative, which throws and returns -1.
                        subNodeAttr.Value = Mid(Trim(.cells(i, 9).Text), 1, Len(Trim(.cells(i, 9).Text)) - 2) + Space(1) + .cells(i, 6).Text '&&1.0.6'add
                        tmpNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2+
                        'EN_HTML
                        subNodeAttr = mInstanceIndex.CreateAttribute("en_title")
                        subNodeAttr.Value = Mid(Trim(.cells(i, 9).Text), 1, Len(Trim(.cells(i, 9).Text)) - 2) + Space(1) + .cells(i, 7).Text '&&1.0.6'add
                        tmpNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2+
                        'ZH_HTML
                        subNodeAttr = mInstanceIndex.CreateAttribute("zh_title")
                        subNodeAttr.Value = Mid(Trim(.cells(i, 9).Text), 1, Len(Trim(.cells(i, 9).Text)) - 2) + Space(1) + .cells(i, 8).Text '&&1.0.6'add
                        tmpNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2+
                        'id_c
                        subNodeAttr = mInstanceIndex.CreateAttribute("id_c") '&&1.2+
                        ' This matches the CategoryItem id_c built from the same ID, which ties
                        ' the item to its category.
                        subNodeAttr.Value = VB.StrConv(Trim(.cells(i, 1).Text), VbStrConv.Uppercase) + "MM"   'add'&&1.0.6
                        tmpNode.Attributes.SetNamedItem(subNodeAttr) '&&1.2+
                        'id_b
                        subNodeAttr = mInstanceIndex.CreateAttribute("id_b") '&&1.0.6
                        ' id_b keeps the full, untrimmed column 9 text.
                        subNodeAttr.Value = .cells(i, 9).Text '&&1.0.6
                        tmpNode.Attributes.SetNamedItem(subNodeAttr) '&&1.0.6
                        tmpNode2.AppendChild(tmpNode) '&&1.2+
                        '                                                                                    【2016/4/5】ここから
                        wJalvotecBookCnt = wJalvotecBookCnt + 1 '&&1.2+.ctg.add
                        '                                                                                    【2016/4/6】ここまで
                    End If '&&1.2+
                    i = i + 1 '&&1.2+
                Loop '&&1.2
                If tmpNode2 IsNot Nothing Then '&&1.2.2,1.0.4
                    ' Each chapter gets JalvotecBookCnt when it is closed, this last one here, and
                    ' only when it holds at least one ChapterItem. The value is the item count plus
                    ' one, so three items give "4".
                    If tmpNode IsNot Nothing Then '&&1.2.2,1.0.4
                        ' Add JalvotecBookCnt attribute to ChapterNode
                        subNodeAttr = mInstanceIndex.CreateAttribute("JalvotecBookCnt")
                        subNodeAttr.Value = wJalvotecBookCnt + 1    'cr
                        tmpNode2.Attributes.SetNamedItem(subNodeAttr)

                        tmpNode2.AppendChild(tmpNode) '&&1.2.2,1.0.4
                        tmpNode = Nothing           'add
                    End If                  '&&1.2.2,1.0.4
                End If                      '&&1.2.2,1.0.4
                ' The last Chapter, still open after the loop, is appended to the Section here.
                subNode.AppendChild(tmpNode2) '&&1.2.2
                mInstanceIndex.DocumentElement.AppendChild(subNode) '&&1.2.2,&&1.2
            End With '&&1.2
            AddChapterNodesMM = 0
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddChapterNodesMM:" & ex.Message & "処理を終了します。")
            AddChapterNodesMM = -1
        End Try

    End Function
End Class
