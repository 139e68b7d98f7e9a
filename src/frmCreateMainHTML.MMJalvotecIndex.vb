' Builds an XML index in the shared field mJalvotecMainIndex from Excel worksheet rows.
' JalvotecCreateInstanceIndexMM must run first: it replaces the document with a fresh one whose
' root is BOOK, and the other two methods append to that root through DocumentElement.
' JalvotecAddCategoryNodeMM adds one Category element that lists the sheet's codes.
' JalvotecAddChapterNodesMM adds a Section of ProductCategory elements, each holding its
' language-tagged book entries. Each method returns 0 on success, or logs the exception text
' through AddMessage into Errs and returns -1, so callers must check the result before going on.
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    Private Function JalvotecCreateInstanceIndexMM() As Integer
        'メンテナンス
        Try
            ' Assigning a new document discards any index built by an earlier run, so calling this
            ' again restarts the whole index.
            mJalvotecMainIndex = New System.Xml.XmlDocument()
            Dim xmlPInstruction As System.Xml.XmlProcessingInstruction
            Dim xmlnewatr As System.Xml.XmlAttribute

            Dim mBook As System.Xml.XmlNode
            mBook = mJalvotecMainIndex.CreateElement("BOOK")
            xmlnewatr = mJalvotecMainIndex.CreateAttribute("title")
            xmlnewatr.Value = "サンプル工業Web整備マニュアル"
            mBook.Attributes.SetNamedItem(xmlnewatr)
            xmlnewatr = mJalvotecMainIndex.CreateAttribute("en_title")
            xmlnewatr.Value = "JALVOTEC Web Overhawl Manual List"
            mBook.Attributes.SetNamedItem(xmlnewatr)
            xmlnewatr = mJalvotecMainIndex.CreateAttribute("zh_title")
            xmlnewatr.Value = "JALVOTEC Web Overhawl Manual List"
            mBook.Attributes.SetNamedItem(xmlnewatr)
            mJalvotecMainIndex.AppendChild(mBook)

            ' The declaration is created after the root and then inserted before
            ' ChildNodes.Item(0), which at this point is BOOK, so it ends up as the document's
            ' first node.
            xmlPInstruction = mJalvotecMainIndex.CreateProcessingInstruction("xml", "version =""1.0""" & Space(1) & "encoding=""utf-8""")
            mJalvotecMainIndex.InsertBefore(xmlPInstruction, mJalvotecMainIndex.ChildNodes.Item(0))

            Return 0
        Catch ex As Exception
            AddMessage(Errs, 0, MsgBoxStyle.Critical, "JalvotecCreateInstanceIndex:" & ex.Message & "処理を終了します。")
            Return -1
        End Try
    End Function
    Private Function JalvotecAddCategoryNodeMM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        'メンテナンス
        Try
            Dim mCategoryNode As System.Xml.XmlNode
            Dim mCategoryItemNode As System.Xml.XmlNode
            Dim mAttr As System.Xml.XmlAttribute
            Dim mXLNo As Integer
            Dim mBcode As String
            ' The Category element is built detached and is attached to the root only after the
            ' whole sheet is read, so a failure inside the loop leaves the document unchanged.
            mCategoryNode = mJalvotecMainIndex.CreateElement("Category")
            With xlsSheet
                mXLNo = 2
                mBcode = ""
                ' Rows are read from row 2 downward until the first row whose column A is blank
                ' after trimming, so row 1 is never read and a blank row inside the data ends the
                ' scan early.
                Do While Len(Trim$(.Cells(mXLNo, 1).Text)) > 0
                    Select Case Trim$(.Cells(mXLNo, 1).Text)
                        ' Rows coded UN are skipped entirely and do not reset the current code, so
                        ' the codes A, UN, A yield only one item.
                        Case "UN"
                        Case Else
                            ' A new CategoryItem starts only when the code differs from that of
                            ' the previous non-UN row. The comparison uses the half-width form, so
                            ' full-width and half-width spellings of one code count as the same.
                            ' Repeats that are not adjacent still give separate items: the codes
                            ' A, A, B, A produce three.
                            If StrConv(Trim(.Cells(mXLNo, 1).Text), vbNarrow) <> mBcode Then
                                mBcode = StrConv(Trim(.Cells(mXLNo, 1).Text), vbNarrow)
                                mCategoryItemNode = mJalvotecMainIndex.CreateElement("CategoryItem")
                                mAttr = mJalvotecMainIndex.CreateAttribute("id_c")
                                ' id_c uses the trimmed code as typed, not its half-width form, so
                                ' code A gives AMM.
                                mAttr.Value = Trim(.Cells(mXLNo, 1).Text) + "MM"
                                mCategoryItemNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("JP_CATEGORY")
                                ' Columns 2 to 4 supply the Japanese, English and Chinese labels
                                ' as displayed text, without trimming.
                                mAttr.Value = .Cells(mXLNo, 2).Text
                                mCategoryItemNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("EN_CATEGORY")
                                mAttr.Value = .Cells(mXLNo, 3).Text
                                mCategoryItemNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("ZH_CATEGORY")
                                mAttr.Value = .Cells(mXLNo, 4).Text
                                mCategoryItemNode.Attributes.SetNamedItem(mAttr)
                                mCategoryItemNode = mCategoryNode.AppendChild(mCategoryItemNode)
                            End If
                    End Select
                    mXLNo = mXLNo + 1
                Loop
                ' This throws, and the method returns -1, if JalvotecCreateInstanceIndexMM has not
                ' built the root first.
                mCategoryNode = mJalvotecMainIndex.DocumentElement.AppendChild(mCategoryNode)
            End With
            ' Category goes after whatever children BOOK already has, so its position depends on
            ' the order in which these methods are called.
            Return 0
        Catch ex As Exception
            AddMessage(Errs, 0, MsgBoxStyle.Critical, "JalvotecAddCategoryNode:" & ex.Message & "処理を終了します。")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Appends a Section and, for each run of consecutive rows sharing a column A code, a
    ''' ProductCategory. Each category holds one JalvotecBookCode per row whose column 9 code ends
    ''' in a language suffix.
    ''' </summary>
    Private Function JalvotecAddChapterNodesMM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        'メンテナンス
        Try
            'メンテナンス用インデックスファイル作成

            Dim mSecNode As System.Xml.XmlNode
            Dim mPCateNode As System.Xml.XmlNode
            Dim mKBookNode As System.Xml.XmlNode
            Dim mAttr As System.Xml.XmlAttribute
            Dim mXLNo As Integer
            Dim mXLSpec As String
            Dim mKBookCnt As Integer

            ' The Section is attached to the root before any row is read, so if a later row
            ' throws, the Section and any categories already finished stay in the document.
            mSecNode = mJalvotecMainIndex.CreateElement("Section")
            mAttr = mJalvotecMainIndex.CreateAttribute("title")
            mAttr.Value = "パーツカタログ"
            mSecNode.Attributes.SetNamedItem(mAttr)
            mAttr = mJalvotecMainIndex.CreateAttribute("en_title")
            mAttr.Value = "Parts List"
            mSecNode.Attributes.SetNamedItem(mAttr)
            mSecNode = mJalvotecMainIndex.DocumentElement.AppendChild(mSecNode)
            With xlsSheet
                mXLNo = 2
                mXLSpec = ""
                Do While Len(Trim$(.Cells(mXLNo, 1).Text)) > 0
                    Select Case Trim$(.Cells(mXLNo, 1).Text)
                        Case "UN"
                        Case Else
                            ' Grouping here compares trimmed codes without half-width conversion,
                            ' unlike JalvotecAddCategoryNodeMM, so the two methods can split the
                            ' same rows differently.
                            If Trim(.Cells(mXLNo, 1).Text) <> mXLSpec Then
                                ' A change of code first closes the open category. Its count
                                ' attribute is set, the pending book node is appended, and the
                                ' category is added to the Section. The pending book is already
                                ' the category's last child, so appending it again keeps the
                                ' order.
                                If mPCateNode IsNot Nothing Then
                                    If mKBookNode IsNot Nothing Then
                                        mAttr = mJalvotecMainIndex.CreateAttribute("JalvotecBookCnt")
                                        mAttr.Value = CStr(mKBookCnt + 1)
                                        mPCateNode.Attributes.SetNamedItem(mAttr)
                                        mPCateNode.AppendChild(mKBookNode)
                                        mKBookNode = Nothing
                                    End If
                                    mSecNode.AppendChild(mPCateNode)
                                    mPCateNode = Nothing
                                    mXLSpec = ""
                                End If
                                mXLSpec = Trim(.Cells(mXLNo, 1).Text)
                                mPCateNode = mJalvotecMainIndex.CreateElement("ProductCategory")
                                mAttr = mJalvotecMainIndex.CreateAttribute("CategoryID")
                                ' CategoryID is the code followed by M, so code A gives AM.
                                mAttr.Value = mXLSpec + "M"
                                mPCateNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("title")
                                mAttr.Value = .Cells(mXLNo, 2).Text
                                mPCateNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                                mAttr.Value = .Cells(mXLNo, 3).Text
                                mPCateNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                                mAttr.Value = .Cells(mXLNo, 4).Text
                                mPCateNode.Attributes.SetNamedItem(mAttr)
                                ' The book count restarts at zero for every category.
                                mKBookCnt = 0
                            End If
                            ' Column 9 holds the book code with a two-letter language suffix. A
                            ' row with a blank column 9 adds no book but still belongs to the
                            ' current category.
                            If Len(Trim$(.Cells(mXLNo, 9).Text)) > 0 Then
                                mKBookNode = mJalvotecMainIndex.CreateElement("JalvotecBookCode")
                                ' The last two characters, upper-cased, select the language, so
                                ' XY123ja and XY123JA both give LANG JA.
                                Select Case StrConv(Mid$(Trim(.Cells(mXLNo, 9).Text), (Len(Trim$(.Cells(mXLNo, 9).Text)) - 1), 2), vbUpperCase)
                                    Case "JA"
                                        mAttr = mJalvotecMainIndex.CreateAttribute("LANG")
                                        mAttr.Value = "JA"
                                        mKBookNode.Attributes.SetNamedItem(mAttr)
                                    Case "EN"
                                        mAttr = mJalvotecMainIndex.CreateAttribute("LANG")
                                        mAttr.Value = "EN"
                                        mKBookNode.Attributes.SetNamedItem(mAttr)
                                    Case "ZH"
                                        mAttr = mJalvotecMainIndex.CreateAttribute("LANG")
                                        mAttr.Value = "ZH"
                                        mKBookNode.Attributes.SetNamedItem(mAttr)
                                    Case Else
                                        ' A row with any other suffix adds no book and does not add
                                        ' to mKBookCnt; the last book added stays pending.
                                        mKBookNode = mPCateNode.LastChild
                                        GoTo [Continue]
                                End Select
                                mAttr = mJalvotecMainIndex.CreateAttribute("title")
                                mAttr.Value = .Cells(mXLNo, 6).Text
                                mKBookNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                                mAttr.Value = .Cells(mXLNo, 7).Text
                                mKBookNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                                mAttr.Value = .Cells(mXLNo, 8).Text
                                mKBookNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("JalvotecBookID")
                                ' JalvotecBookID is the trimmed code without its two-character
                                ' suffix, so XY123JA gives XY123. id_b keeps the cell text exactly
                                ' as displayed.
                                mAttr.Value = Mid$(Trim$(.Cells(mXLNo, 9).Text), 1, (Len(Trim$(.Cells(mXLNo, 9).Text)) - 2))
                                mKBookNode.Attributes.SetNamedItem(mAttr)
                                mAttr = mJalvotecMainIndex.CreateAttribute("id_b")
                                mAttr.Value = .Cells(mXLNo, 9).Text
                                mKBookNode.Attributes.SetNamedItem(mAttr)
                                mPCateNode.AppendChild(mKBookNode)
                                ' mKBookNode keeps pointing at this book after the append, and
                                ' this is the pending node that is closed on the next code change.
                                mKBookCnt = mKBookCnt + 1
                            End If
[Continue]:
                    End Select
                    mXLNo = mXLNo + 1
                Loop
                ' No later row triggers the close of the last open category, so after the loop it
                ' is closed here the same way as on a code change.
                If mPCateNode IsNot Nothing Then
                    If mKBookNode IsNot Nothing Then
                        mAttr = mJalvotecMainIndex.CreateAttribute("JalvotecBookCnt")
                        mAttr.Value = CStr(mKBookCnt + 1)
                        mPCateNode.Attributes.SetNamedItem(mAttr)
                        mPCateNode.AppendChild(mKBookNode)
                        mKBookNode = Nothing
                    End If
                    mSecNode.AppendChild(mPCateNode)
                End If
            End With
            Return 0
        Catch ex As Exception
            AddMessage(Errs, 0, MsgBoxStyle.Critical, "JalvotecAddChapterNodesMM:" & ex.Message & "処理を終了します。")
            Return -1
        End Try
    End Function

End Class
