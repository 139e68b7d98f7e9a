' Builds menu index XML from Excel worksheet rows and fixed titles, writing into two XmlDocument
' fields of the form. The chapter builder appends a Parts List section to the existing root of
' mInstanceIndex. Under it, Chapter and ChapterItem elements are nested by grouping consecutive
' rows on columns 1, 5 and 9. A second method appends a fixed Parts Information section with one
' item to the same document. The other document is first replaced by a new BOOK root with an XML
' declaration, after which a Category element is appended to it, so those two calls must run in
' that order. Every method returns 0 on success, or reports the exception text to Errs through
' AddMessage and returns -1.
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------
    ' 機能      : Chapter ノードを作成する
    ' 返り値    : 0：正常終了 0以外：異常終了
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' 引数      : xlsSheet :メニュー部品xlsxシートオブジェクト
    '------------------------------------------------------------------------------
    Private Function AddChapterNodes(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer

        ' nRow walks the sheet from row 2 downward. The loop stops at the first row whose trimmed
        ' column 1 is empty, so a blank column 1 ends the read even if filled rows follow it.
        Dim nRow As Integer

        Dim EL_SECTION As System.Xml.XmlNode

        ' These hold the currently open node at each depth: level 1 is keyed by column 1, level 2
        ' by column 5, level 3 by column 9, and level 4 is the latest ChapterItem. A level is
        ' attached to its parent only when its key changes or after the loop, and its variable is
        ' set to Nothing once it has been appended, which is how later checks know it is already
        ' placed.
        Dim EL_CHAPTER1 As System.Xml.XmlNode
        Dim EL_CHAPTER2 As System.Xml.XmlNode
        Dim EL_CHAPTER3 As System.Xml.XmlNode
        Dim EL_CHAPTER4 As System.Xml.XmlNode
        Dim EL_SECTION1 As System.Xml.XmlNode
        Dim ATTR As System.Xml.XmlAttribute
        ' wkC1 to wkC3 keep the trimmed key of the open chapter at each level. Comparing the
        ' current row's key with them detects the start of a new group.
        Dim wkC1 As String
        Dim wkC2 As String
        Dim wkC3 As String
        Try

            ' The Section is appended to the document root at once, so chapters attached to it
            ' later appear in mInstanceIndex. If an exception stops the loop, nodes attached so
            ' far stay there. mInstanceIndex must already have a root element; without one, the
            ' append throws and -1 is returned.
            EL_SECTION = mInstanceIndex.CreateElement("Section")
            ATTR = mInstanceIndex.CreateAttribute("title")
            ATTR.Value = "パーツリスト"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("en_title")
            ATTR.Value = "Parts List"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("zh_title")
            ATTR.Value = "Parts List"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            EL_SECTION = mInstanceIndex.DocumentElement.AppendChild(EL_SECTION)

            EL_SECTION1 = mInstanceIndex.CreateElement("Chapter")
            ATTR = mInstanceIndex.CreateAttribute("title")
            ATTR.Value = "ユニット"
            EL_SECTION1.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("en_title")
            ATTR.Value = "UNIT"
            EL_SECTION1.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("zh_title")
            ATTR.Value = "UNIT"
            EL_SECTION1.Attributes.SetNamedItem(ATTR)
            With xlsSheet
                nRow = 2
                wkC1 = ""
                Do Until Len(Trim(.Cells(nRow, 1).Text)) = 0
                    ' A new column 1 key closes the whole open branch from the bottom up: the item
                    ' goes into level 3, level 3 into level 2, level 2 into level 1, and level 1
                    ' into the Section. Example with columns 1, 5 and 9: rows (A,X,P), (A,X,Q) and
                    ' (B,X,P) give chapter A, whose X holds P and Q, then chapter B with its own X
                    ' and P.
                    If Trim(.Cells(nRow, 1).Text) <> wkC1 Then
                        If Not EL_CHAPTER1 Is Nothing Then
                            If Not EL_CHAPTER2 Is Nothing Then
                                If Not EL_CHAPTER3 Is Nothing Then
                                    If Not EL_CHAPTER4 Is Nothing Then
                                        EL_CHAPTER3.AppendChild(EL_CHAPTER4)
                                        EL_CHAPTER4 = Nothing
                                    End If
                                    EL_CHAPTER2.AppendChild(EL_CHAPTER3)
                                    EL_CHAPTER3 = Nothing
                                End If
                                EL_CHAPTER1.AppendChild(EL_CHAPTER2)
                                EL_CHAPTER2 = Nothing
                            End If
                            EL_SECTION.AppendChild(EL_CHAPTER1)
                            EL_CHAPTER1 = Nothing
                            ' Resetting the lower keys to an empty string makes levels 2 and 3
                            ' open fresh chapters under the new level 1 chapter, even when columns
                            ' 5 and 9 repeat the previous row, as X does in the example above.
                            ' Since an unset String also compares equal to an empty string, a
                            ' blank column 5 or 9 on a group's first row opens no chapter at that
                            ' level.
                            wkC1 = ""
                            wkC2 = ""
                            wkC3 = ""
                        End If
                        wkC1 = Trim(.Cells(nRow, 1).Text)
                        EL_CHAPTER1 = mInstanceIndex.CreateElement("Chapter")
                        ATTR = mInstanceIndex.CreateAttribute("title")
                        ' Titles take the untrimmed displayed cell text, while the grouping keys
                        ' are trimmed. Two rows whose keys differ only in surrounding spaces
                        ' therefore share one chapter, and that chapter keeps the titles of its
                        ' first row.
                        ATTR.Value = .Cells(nRow, 2).Text
                        EL_CHAPTER1.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("en_title")
                        ATTR.Value = .Cells(nRow, 3).Text
                        EL_CHAPTER1.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("zh_title")
                        ATTR.Value = .Cells(nRow, 4).Text
                        EL_CHAPTER1.Attributes.SetNamedItem(ATTR)
                    End If

                    ' Level 2 follows the same pattern as level 1 but closes only itself and the
                    ' levels below it, so a change in column 5 alone keeps the current level 1
                    ' chapter open.
                    If Trim(.Cells(nRow, 5).Text) <> wkC2 Then
                        If Not EL_CHAPTER2 Is Nothing Then
                            If Not EL_CHAPTER3 Is Nothing Then
                                If Not EL_CHAPTER4 Is Nothing Then
                                    EL_CHAPTER3.AppendChild(EL_CHAPTER4)
                                    EL_CHAPTER4 = Nothing
                                End If
                                EL_CHAPTER2.AppendChild(EL_CHAPTER3)
                                EL_CHAPTER3 = Nothing
                            End If
                            EL_CHAPTER1.AppendChild(EL_CHAPTER2)
                            EL_CHAPTER2 = Nothing
                            wkC2 = ""
                            wkC3 = ""
                        End If
                        wkC2 = Trim(.Cells(nRow, 5).Text)
                        EL_CHAPTER2 = mInstanceIndex.CreateElement("Chapter")
                        ATTR = mInstanceIndex.CreateAttribute("title")
                        ATTR.Value = .Cells(nRow, 6).Text
                        EL_CHAPTER2.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("en_title")
                        ATTR.Value = .Cells(nRow, 7).Text
                        EL_CHAPTER2.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("zh_title")
                        ATTR.Value = .Cells(nRow, 8).Text
                        EL_CHAPTER2.Attributes.SetNamedItem(ATTR)
                    End If

                    ' A change in column 9 alone closes only the level 3 chapter and its item. The
                    ' new level 3 chapter uses column 9 itself, the key cell, for all three
                    ' language titles.
                    If Trim(.Cells(nRow, 9).Text) <> wkC3 Then
                        If Not EL_CHAPTER3 Is Nothing Then
                            If Not EL_CHAPTER4 Is Nothing Then
                                EL_CHAPTER3.AppendChild(EL_CHAPTER4)
                                EL_CHAPTER4 = Nothing
                            End If
                            EL_CHAPTER2.AppendChild(EL_CHAPTER3)
                            EL_CHAPTER3 = Nothing
                            wkC3 = ""
                        End If

                        wkC3 = Trim(.Cells(nRow, 9).Text)
                        EL_CHAPTER3 = mInstanceIndex.CreateElement("Chapter")
                        ATTR = mInstanceIndex.CreateAttribute("title")
                        ATTR.Value = .Cells(nRow, 9).Text
                        EL_CHAPTER3.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("en_title")
                        ATTR.Value = .Cells(nRow, 9).Text
                        EL_CHAPTER3.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("zh_title")
                        ATTR.Value = .Cells(nRow, 9).Text
                        EL_CHAPTER3.Attributes.SetNamedItem(ATTR)
                    End If
                    ' Only rows with text in column 21 produce a ChapterItem; other rows only
                    ' drive the grouping. The item is appended to the open level 3 chapter right
                    ' away, so such a row needs a level 3 chapter to be open; otherwise the append
                    ' throws and the function returns -1.
                    If Len(Trim(.Cells(nRow, 21).Text)) > 0 Then
                        EL_CHAPTER4 = mInstanceIndex.CreateElement("ChapterItem")
                        ATTR = mInstanceIndex.CreateAttribute("title")
                        ATTR.Value = .Cells(nRow, 18).Text
                        EL_CHAPTER4.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("en_title")
                        ATTR.Value = .Cells(nRow, 19).Text
                        EL_CHAPTER4.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("zh_title")
                        ATTR.Value = .Cells(nRow, 20).Text
                        EL_CHAPTER4.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("id_c")
                        ' Ids are upper-cased, e.g. "ab12" becomes "AB12". id_c comes from the
                        ' trimmed column 1 text.
                        ATTR.Value = StrConv(Trim(.Cells(nRow, 1).Text), VbStrConv.Uppercase)
                        EL_CHAPTER4.Attributes.SetNamedItem(ATTR)
                        ATTR = mInstanceIndex.CreateAttribute("id_b")
                        ' id_b comes from column 21 and is upper-cased without trimming, unlike
                        ' id_c.
                        ATTR.Value = StrConv(.Cells(nRow, 21).Text, VbStrConv.Uppercase)
                        EL_CHAPTER4.Attributes.SetNamedItem(ATTR)
                        ' EL_CHAPTER4 keeps a reference to this item after it is attached. The
                        ' later appends of EL_CHAPTER4 to EL_CHAPTER3 move a node that is already
                        ' its last child, so the order of items there does not change.
                        EL_CHAPTER3.AppendChild(EL_CHAPTER4)
                    End If
                    nRow = nRow + 1
                Loop

                ' After the last row no key change has fired, so the still-open branch is closed
                ' bottom-up here. EL_CHAPTER1 is appended to the Section even when no lower level
                ' was opened under it.
                If Not EL_CHAPTER3 Is Nothing Then
                    If Not EL_CHAPTER4 Is Nothing Then
                        EL_CHAPTER3.AppendChild(EL_CHAPTER4)
                        EL_CHAPTER4 = Nothing
                    End If
                End If
                If Not EL_CHAPTER2 Is Nothing Then
                    If Not EL_CHAPTER3 Is Nothing Then
                        EL_CHAPTER2.AppendChild(EL_CHAPTER3)
                        EL_CHAPTER3 = Nothing
                    End If
                End If
                If Not EL_CHAPTER1 Is Nothing Then
                    If Not EL_CHAPTER2 Is Nothing Then
                        EL_CHAPTER1.AppendChild(EL_CHAPTER2)
                        EL_CHAPTER2 = Nothing
                    End If
                    EL_SECTION.AppendChild(EL_CHAPTER1)
                End If
                If EL_SECTION1.ChildNodes.Count > 0 Then
                    EL_SECTION.AppendChild(EL_SECTION1)
                End If
            End With
            ' Reached only when every row was read without an exception; any exception, including
            ' one raised while reading a cell, ends in the Catch branch instead.
            AddChapterNodes = 0
        Catch ex As Exception
            AddMessage(Errs, "0", vbCritical, "AddChapterNodes:" & ex.Message & "処理を終了します。")
            AddChapterNodes = -1
        End Try
    End Function
    '------------------------------------------------------------------------------
    ' 機能      : Chapter ノードを作成する
    ' 返り値    : 0：正常終了 0以外：異常終了
    ' 機能説明  : 
    ' 備考      : 
    ' 
    '------------------------------------------------------------------------------
    Private Function AddNEWSChapterNode() As Integer
        ' Takes no sheet input: it appends a fixed Parts Information section holding one
        ' ChapterItem. Its ids are already in upper case, like the ids written from the sheet.
        ' Like the chapter builder, it needs mInstanceIndex to have a root element.
        Try
            Dim EL_SECTION As System.Xml.XmlNode
            Dim EL_CHAPTERITEM As System.Xml.XmlNode
            Dim ATTR As System.Xml.XmlAttribute
            EL_SECTION = mInstanceIndex.CreateElement("Section")
            ATTR = mInstanceIndex.CreateAttribute("title")
            ATTR.Value = "部品情報"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("en_title")
            ATTR.Value = "Parts Information"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("zh_title")
            ATTR.Value = "Parts Information"
            EL_SECTION.Attributes.SetNamedItem(ATTR)
            ' AppendChild returns the appended node, so EL_SECTION still refers to the section
            ' that now sits under the root.
            EL_SECTION = mInstanceIndex.DocumentElement.AppendChild(EL_SECTION)

            EL_CHAPTERITEM = mInstanceIndex.CreateElement("ChapterItem")
            ATTR = mInstanceIndex.CreateAttribute("title")
            ATTR.Value = "部品情報"
            EL_CHAPTERITEM.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("en_title")
            ATTR.Value = "Parts Information"
            EL_CHAPTERITEM.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("zh_title")
            ATTR.Value = "Parts Information"
            EL_CHAPTERITEM.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("id_c")
            ATTR.Value = "NEWS"
            EL_CHAPTERITEM.Attributes.SetNamedItem(ATTR)
            ATTR = mInstanceIndex.CreateAttribute("id_b")
            ATTR.Value = "PARTSINFORMATION"
            EL_CHAPTERITEM.Attributes.SetNamedItem(ATTR)
            ' Since the Section is already in the document, attaching the item here makes it
            ' appear in mInstanceIndex directly.
            EL_SECTION.AppendChild(EL_CHAPTERITEM)

            AddNEWSChapterNode = 0
        Catch ex As Exception
            AddMessage(Errs, "0", vbCritical, "AddNEWSChapterNode:" & ex.Message & "処理を終了します。")
            AddNEWSChapterNode = -1
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' 機能      : メニューインスタンスデータを作成
    ' 返り値    : 0：正常終了 0以外：異常終了
    ' 機能説明  : 
    ' 備考      : 
    ' 
    '------------------------------------------------------------------------------
    Private Function JalvotecCreateInstanceIndex() As Integer
        Try
            ' Replaces any earlier mJalvotecMainIndex, so nodes added to the previous document are
            ' discarded.
            mJalvotecMainIndex = New System.Xml.XmlDocument

            Dim ELE_BOOK As System.Xml.XmlNode
            Dim myPI As System.Xml.XmlProcessingInstruction
            Dim ATTR As System.Xml.XmlAttribute
            ' BOOK becomes the single root element of the new document, with fixed titles in three
            ' languages. The Category element is later appended under it.
            ELE_BOOK = mJalvotecMainIndex.CreateElement("BOOK")
            ATTR = mJalvotecMainIndex.CreateAttribute("title")
            ATTR.Value = "サンプル工業Webパーツリスト"
            ELE_BOOK.Attributes.SetNamedItem(ATTR)
            ATTR = mJalvotecMainIndex.CreateAttribute("en_title")
            ATTR.Value = "JALVOTEC Web Parts List"
            ELE_BOOK.Attributes.SetNamedItem(ATTR)
            ATTR = mJalvotecMainIndex.CreateAttribute("zh_title")
            ATTR.Value = "JALVOTEC Web Parts List"
            ELE_BOOK.Attributes.SetNamedItem(ATTR)
            mJalvotecMainIndex.AppendChild(ELE_BOOK)
            ' The declaration is created after the root is appended and then inserted before child
            ' 0. At that point child 0 is BOOK, so the declaration ends up as the document's first
            ' node.
            myPI = mJalvotecMainIndex.CreateProcessingInstruction("xml", "version =""1.0""" & Space(1) & "encoding=""utf-8""")
            mJalvotecMainIndex.InsertBefore(myPI, mJalvotecMainIndex.ChildNodes.Item(0))
            ' Returns 0 only after both the root and the declaration are in place.
            JalvotecCreateInstanceIndex = 0
        Catch ex As Exception
            AddMessage(Errs, "0", vbCritical, "JalvotecCreateInstanceIndex:" & ex.Message & "処理を終了します。")
            JalvotecCreateInstanceIndex = -1
        End Try
    End Function
    '------------------------------------------------------------------------------
    ' 機能      : メニューインデックスデータを作成
    ' 返り値    : 0：正常終了 0以外：異常終了
    ' 機能説明  : 
    ' 備考      : 
    ' 
    ' 引数      : xlsSheet メニュー部品、ナビxlsシートオブジェクト
    '------------------------------------------------------------------------------
    Private Function JalvotecAddCategoryNode(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        ' Needs JalvotecCreateInstanceIndex to have run first; otherwise there is no root element
        ' and the function returns -1. Adds one CategoryItem per run of equal column 1 values.
        Try
            Dim elCategory As System.Xml.XmlNode
            Dim elItem As System.Xml.XmlNode
            Dim ATTR As System.Xml.XmlAttribute
            Dim nRow As Integer
            Dim wkC1 As String
            ' Category is built detached from the document and collects CategoryItems in sheet
            ' order.
            elCategory = mJalvotecMainIndex.CreateElement("Category")
            With xlsSheet
                ' Reading starts at row 2 and stops at the first row whose trimmed column 1 is
                ' blank, the same rule the chapter builder uses.
                nRow = 2
                wkC1 = ""
                Do Until Len(Trim(.Cells(nRow, 1).Text)) = 0
                    ' Unlike AddChapterNodes, id_c is not upper-cased. A value that reappears
                    ' after a different one gets a second CategoryItem.
                    If Trim(.Cells(nRow, 1).Text) <> wkC1 Then
                        wkC1 = Trim(.Cells(nRow, 1).Text)
                        elItem = mJalvotecMainIndex.CreateElement("CategoryItem")
                        ATTR = mJalvotecMainIndex.CreateAttribute("id_c")
                        ATTR.Value = Trim(.Cells(nRow, 1).Text)
                        elItem.Attributes.SetNamedItem(ATTR)
                        ATTR = mJalvotecMainIndex.CreateAttribute("JP_CATEGORY")
                        ' Category names in columns 2 to 4 are copied untrimmed from the displayed
                        ' text, and only the first row of each run supplies them. For example,
                        ' column 1 values A, A and B in rows 2 to 4 give two items, whose names
                        ' come from rows 2 and 4.
                        ATTR.Value = .Cells(nRow, 2).Text
                        elItem.Attributes.SetNamedItem(ATTR)
                        ATTR = mJalvotecMainIndex.CreateAttribute("EN_CATEGORY")
                        ATTR.Value = .Cells(nRow, 3).Text
                        elItem.Attributes.SetNamedItem(ATTR)
                        ATTR = mJalvotecMainIndex.CreateAttribute("ZH_CATEGORY")
                        ATTR.Value = .Cells(nRow, 4).Text
                        elItem.Attributes.SetNamedItem(ATTR)
                        ' AppendChild returns the same node, so elItem keeps referring to the item
                        ' now inside Category.
                        elItem = elCategory.AppendChild(elItem)
                    End If
                    nRow = nRow + 1
                Loop

                ' Category is attached only after the loop, so a failure partway through the sheet
                ' leaves mJalvotecMainIndex unchanged. An empty sheet still adds an empty
                ' Category.
                elCategory = mJalvotecMainIndex.DocumentElement.AppendChild(elCategory)
            End With
            JalvotecAddCategoryNode = 0
        Catch ex As Exception
            ' On failure no Category has been attached, since the append to the root is the last
            ' step before the return value is set.
            AddMessage(Errs, "0", vbCritical, "JalvotecAddCategoryNode:" & ex.Message & "処理を終了します。")
            JalvotecAddCategoryNode = -1
        End Try
    End Function
End Class
