' Builds XML index documents from a worksheet that lists manuals. AddChapterNodesOHM fills
' mInstanceIndex, and JalvotecCreateInstanceIndexOHM followed by JalvotecAddChapterNodesOHM fills
' mJalvotecMainIndex. Each reads rows from 2 downward until column 1 is blank, groups consecutive
' rows with the same column 1 code, and splits the last two characters off the column 9 code.
' CreateMainMMHTML opens the MM workbook in Excel, runs the MM steps in a fixed order, stops at
' the first nonzero status and shuts Excel in its Finally block. Every function returns 0 on
' success or -1, and caught exceptions are logged through AddMessage.
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends to mInstanceIndex a Section holding a Chapter for each run of rows with the same
    ''' column 1 code, and a ChapterItem for each of those rows that has a column 9 code.
    ''' mInstanceIndex must already have a document element.
    ''' </summary>
    Private Function AddChapterNodesOHM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        Dim xmlChapter As System.Xml.XmlNode
        Dim xmlnew As System.Xml.XmlNode
        Dim xmlnode As System.Xml.XmlNode
        Dim xmlChapterItem As System.Xml.XmlNode
        Dim xmlatr As System.Xml.XmlAttribute
        Dim iCntr As Integer
        Dim strChapter As String
        Dim cntr As Integer

        Try
            xmlChapter = mInstanceIndex.CreateElement("Section")
            xmlatr = mInstanceIndex.CreateAttribute("title")
            xmlatr.Value = "分解要領書"
            xmlChapter.Attributes.SetNamedItem(xmlatr)
            xmlatr = mInstanceIndex.CreateAttribute("en_title")
            xmlatr.Value = "OverHaul Manual"
            xmlChapter.Attributes.SetNamedItem(xmlatr)
            xmlatr = mInstanceIndex.CreateAttribute("zh_title")
            xmlatr.Value = "修理零件公告 "
            xmlChapter.Attributes.SetNamedItem(xmlatr)

            ' AppendChild returns the appended node, so xmlChapter now refers to the section in
            ' the tree, and each Chapter below is added to it directly.
            xmlChapter = mInstanceIndex.DocumentElement.AppendChild(xmlChapter)

            With xlsSheet
                iCntr = 2
                strChapter = ""
                ' Row 1 is never read, and the first row whose column 1 is blank after trimming
                ' ends the loop, even if later rows hold data.
                While (Len(Trim(.Cells(iCntr, 1).Text)) > 0)
                    ' Grouping is by consecutive runs and is case sensitive, so codes A, A, B, A
                    ' make three chapters, with the second A run a Chapter of its own.
                    If Trim(.Cells(iCntr, 1).Text) <> strChapter Then
                        ' A change of code closes the chapter built so far, which is only now
                        ' appended to the section, after its items and count are set.
                        If Not xmlnew Is Nothing Then
                            If Not xmlChapterItem Is Nothing Then
                                xmlatr = mInstanceIndex.CreateAttribute("JalvotecBookCnt")
                                xmlatr.Value = CStr(cntr + 1)
                                xmlnew.Attributes.SetNamedItem(xmlatr)
                                ' Clearing the item means the next chapter counts as having no
                                ' items until one is added, so a chapter without items gets no
                                ' JalvotecBookCnt.
                                xmlChapterItem = Nothing
                            End If
                            xmlnode = xmlChapter.AppendChild(xmlnew)
                            xmlnew = Nothing
                            strChapter = ""
                        End If

                        strChapter = Trim(.Cells(iCntr, 1).Text)
                        xmlnew = mInstanceIndex.CreateElement("Chapter")
                        xmlatr = mInstanceIndex.CreateAttribute("title")
                        xmlatr.Value = .Cells(iCntr, 2).Text
                        xmlnew.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("en_title")
                        xmlatr.Value = .Cells(iCntr, 3).Text
                        xmlnew.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("zh_title")
                        xmlatr.Value = .Cells(iCntr, 4).Text
                        xmlnew.Attributes.SetNamedItem(xmlatr)

                        ' cntr counts only the ChapterItems of the current chapter.
                        cntr = 0
                    End If
                    ' A row with a blank column 9 can still open a chapter, but it adds no item.
                    If Len(Trim(.Cells(iCntr, 9).Text)) > 0 Then
                        xmlChapterItem = mInstanceIndex.CreateElement("ChapterItem")
                        xmlatr = mInstanceIndex.CreateAttribute("title")
                        ' The title is the trimmed column 9 code without its last two characters,
                        ' then a space and the column 6 text, so ABC123JA with Pump gives ABC123
                        ' Pump. A one-character code gives Mid a negative length, which raises an
                        ' error and makes the function return -1.
                        xmlatr.Value = Mid(Trim(.Cells(iCntr, 9).Text), 1, Len(Trim(.Cells(iCntr, 9).Text)) - 2) + Space(1) + .Cells(iCntr, 6).Text
                        xmlChapterItem.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("en_title")
                        ' en_title and zh_title use the same prefix, with the text of columns 7
                        ' and 8.
                        xmlatr.Value = Mid(Trim(.Cells(iCntr, 9).Text), 1, Len(Trim(.Cells(iCntr, 9).Text)) - 2) + Space(1) + .Cells(iCntr, 7).Text
                        xmlChapterItem.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("zh_title")
                        xmlatr.Value = Mid(Trim(.Cells(iCntr, 9).Text), 1, Len(Trim(.Cells(iCntr, 9).Text)) - 2) + Space(1) + .Cells(iCntr, 8).Text
                        xmlChapterItem.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("id_c")
                        ' id_c is the chapter code upper-cased with O appended, so code ab gives
                        ' ABO.
                        xmlatr.Value = StrConv(Trim(.Cells(iCntr, 1).Text), VbStrConv.Uppercase) + "O"
                        xmlChapterItem.Attributes.SetNamedItem(xmlatr)
                        xmlatr = mInstanceIndex.CreateAttribute("id_b")
                        ' id_b keeps the full column 9 text, untrimmed and still ending in its
                        ' two-character suffix.
                        xmlatr.Value = .Cells(iCntr, 9).Text
                        xmlChapterItem.Attributes.SetNamedItem(xmlatr)

                        xmlnew.AppendChild(xmlChapterItem)
                        cntr = cntr + 1
                    End If
                    iCntr = iCntr + 1
                End While

                ' Chapters are only closed when the code changes, so the last one is finished
                ' here.
                If Not xmlnew Is Nothing Then
                    If Not xmlChapterItem Is Nothing Then
                        xmlatr = mInstanceIndex.CreateAttribute("JalvotecBookCnt")
                        ' The count is one more than the number of ChapterItem elements in the
                        ' chapter, so 3 items give "4". Each chapter gets it when it is closed, if
                        ' it has at least one item.
                        xmlatr.Value = CStr(cntr + 1)
                        xmlnew.Attributes.SetNamedItem(xmlatr)
                        ' xmlChapterItem is already the chapter's last child, and AppendChild
                        ' moves a node that is already in the tree, so its position stays the
                        ' same.
                        xmlnew.AppendChild(xmlChapterItem)
                        xmlChapterItem = Nothing
                    End If
                End If

                xmlnode = xmlChapter.AppendChild(xmlnew)
                ' The section is already the last child of the document element, so appending it
                ' again leaves the order unchanged.
                xmlnode = mInstanceIndex.DocumentElement.AppendChild(xmlChapter)
            End With
            Return (0)
        Catch ex As Exception
            ' The section was attached before the loop, so a failure leaves a partly filled
            ' section in mInstanceIndex.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "AddChapterNodesOHM:" + ex.Message + "処理を終了します。")
            Return (-1)
        End Try

    End Function
    ''' <summary>
    ''' Replaces mJalvotecMainIndex with a new document holding only a BOOK root with three titles,
    ''' preceded by an XML declaration. Nodes added to the earlier document are lost, so this must
    ''' run before the Jalvotec add functions.
    ''' </summary>
    Private Function JalvotecCreateInstanceIndexOHM() As Integer

        Try
            mJalvotecMainIndex = New System.Xml.XmlDocument

            Dim xmlnode As System.Xml.XmlNode
            Dim xmlprocins As System.Xml.XmlProcessingInstruction
            Dim xmlatr As System.Xml.XmlAttribute

            xmlnode = mJalvotecMainIndex.CreateElement("BOOK")

            xmlatr = mJalvotecMainIndex.CreateAttribute("title")
            xmlatr.Value = "サンプル工業Web分解要領書"
            xmlnode.Attributes.SetNamedItem(xmlatr)
            xmlatr = mJalvotecMainIndex.CreateAttribute("en_title")
            xmlatr.Value = "JALVOTEC Web Overhawl Manual List"
            xmlnode.Attributes.SetNamedItem(xmlatr)
            xmlatr = mJalvotecMainIndex.CreateAttribute("zh_title")
            xmlatr.Value = "JALVOTEC Web Overhawl Manual List"
            xmlnode.Attributes.SetNamedItem(xmlatr)

            mJalvotecMainIndex.AppendChild(xmlnode)
            xmlprocins = mJalvotecMainIndex.CreateProcessingInstruction("xml", "version =" + Chr(34) + "1.0" + Chr(34) + _
                                                               Space(1) + "encoding=" + Chr(34) + "utf-8" + Chr(34))
            ' Item 0 is the BOOK root, so inserting before it makes the declaration the first node
            ' of the document.
            mJalvotecMainIndex.InsertBefore(xmlprocins, mJalvotecMainIndex.ChildNodes.Item(0))
            Return (0)
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "JalvotecCreateInstanceIndex:" + ex.Message + "処理を終了します。")
            Return (-1)
        End Try

    End Function
    ''' <summary>
    ''' Appends a parts-catalog Section to mJalvotecMainIndex, with one ProductCategory per run of
    ''' column 1 codes and one JalvotecBookCode per code ending in JA, EN or ZH. It appends to the
    ''' document element, so JalvotecCreateInstanceIndexOHM must run first. Returns 0, or -1 after
    ''' logging the error.
    ''' </summary>
    Private Function JalvotecAddChapterNodesOHM(ByVal xlsSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer

        Dim xmlnode As System.Xml.XmlNode
        Dim xmlnew As System.Xml.XmlNode
        Dim xmlnew_x As System.Xml.XmlNode
        Dim xmlatr As System.Xml.XmlAttribute
        Dim iCntr As Integer
        Dim strChapter As String
        Dim iCounter As Integer

        Try
            xmlnode = mJalvotecMainIndex.CreateElement("Section")
            xmlatr = mJalvotecMainIndex.CreateAttribute("title")
            xmlatr.Value = "パーツカタログ"
            xmlnode.Attributes.SetNamedItem(xmlatr)
            xmlatr = mJalvotecMainIndex.CreateAttribute("en_title")
            xmlatr.Value = "Parts Catalog"
            xmlnode.Attributes.SetNamedItem(xmlatr)

            ' The section is attached at once, and each ProductCategory is added to it when that
            ' category is closed.
            xmlnode = mJalvotecMainIndex.DocumentElement.AppendChild(xmlnode)

            With xlsSheet
                iCntr = 2
                strChapter = ""
                While (Len(Trim(.Cells(iCntr, 1).Text)) > 0)
                    ' Rows coded UN are skipped without closing the open category, so rows A, UN,
                    ' A stay one ProductCategory.
                    If Trim(.Cells(iCntr, 1).Text) = "UN" Then

                    Else
                        If Trim(.Cells(iCntr, 1).Text) <> strChapter Then
                            If Not xmlnew Is Nothing Then
                                If Not xmlnew_x Is Nothing Then
                                    xmlatr = mJalvotecMainIndex.CreateAttribute("JalvotecBookCnt")
                                    xmlatr.Value = CStr(iCounter + 1)
                                    xmlnew.Attributes.SetNamedItem(xmlatr)
                                    xmlnew.AppendChild(xmlnew_x)
                                    xmlnew_x = Nothing
                                End If
                                xmlnode.AppendChild(xmlnew)
                                xmlnew = Nothing
                                strChapter = ""
                            End If

                            strChapter = Trim(.Cells(iCntr, 1).Text)
                            xmlnew = mJalvotecMainIndex.CreateElement("ProductCategory")
                            xmlatr = mJalvotecMainIndex.CreateAttribute("CategoryID")
                            ' CategoryID is the trimmed code plus O with its case kept, unlike
                            ' id_c in AddChapterNodesOHM, which is upper-cased.
                            xmlatr.Value = strChapter + "O"
                            xmlnew.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("title")
                            xmlatr.Value = .Cells(iCntr, 2).Text
                            xmlnew.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("en_title")
                            xmlatr.Value = .Cells(iCntr, 3).Text
                            xmlnew.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("zh_title")
                            xmlatr.Value = .Cells(iCntr, 4).Text
                            xmlnew.Attributes.SetNamedItem(xmlatr)

                            iCounter = 0
                        End If
                        If Len(Trim(.Cells(iCntr, 9).Text)) > 0 Then
                            xmlnew_x = mJalvotecMainIndex.CreateElement("JalvotecBookCode")
                            ' The language is the last two characters of the trimmed column 9 code
                            ' in upper case, so ABC123en gives EN. A one-character code makes Mid
                            ' start at 0, which raises an error and returns -1.
                            Select Case StrConv(Mid(Trim(.Cells(iCntr, 9).Text), Len(Trim(.Cells(iCntr, 9).Text)) - 1, 2), VbStrConv.Uppercase)
                                Case "JA"
                                    xmlatr = mJalvotecMainIndex.CreateAttribute("LANG")
                                    xmlatr.Value = "JA"
                                    xmlnew_x.Attributes.SetNamedItem(xmlatr)
                                Case "EN"
                                    xmlatr = mJalvotecMainIndex.CreateAttribute("LANG")
                                    xmlatr.Value = "EN"
                                    xmlnew_x.Attributes.SetNamedItem(xmlatr)
                                Case "ZH"
                                    xmlatr = mJalvotecMainIndex.CreateAttribute("LANG")
                                    xmlatr.Value = "ZH"
                                    xmlnew_x.Attributes.SetNamedItem(xmlatr)
                                Case Else
                                    ' A row with any other suffix adds no JalvotecBookCode and is
                                    ' not counted in iCounter; the last book added stays pending.
                                    xmlnew_x = xmlnew.LastChild
                                    ' The jump skips the attributes and the append, so the element
                                    ' created for this row is dropped; if the category has no
                                    ' books yet, xmlnew_x becomes Nothing and no count is set on
                                    ' close.
                                    GoTo NextRow
                            End Select
                            xmlatr = mJalvotecMainIndex.CreateAttribute("title")
                            xmlatr.Value = .Cells(iCntr, 6).Text
                            xmlnew_x.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("en_title")
                            xmlatr.Value = .Cells(iCntr, 7).Text
                            xmlnew_x.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("zh_title")
                            xmlatr.Value = .Cells(iCntr, 8).Text
                            xmlnew_x.Attributes.SetNamedItem(xmlatr)

                            xmlatr = mJalvotecMainIndex.CreateAttribute("JalvotecBookID")
                            ' JalvotecBookID is the code without its language suffix, so ABC123JA
                            ' gives ABC123, while id_b below keeps the full text.
                            xmlatr.Value = Mid(Trim(.Cells(iCntr, 9).Text), 1, Len(Trim(.Cells(iCntr, 9).Text)) - 2)
                            xmlnew_x.Attributes.SetNamedItem(xmlatr)
                            xmlatr = mJalvotecMainIndex.CreateAttribute("id_b")
                            xmlatr.Value = .Cells(iCntr, 9).Text
                            xmlnew_x.Attributes.SetNamedItem(xmlatr)

                            xmlnew.AppendChild(xmlnew_x)
                            ' iCounter counts only the books appended to this category and is
                            ' reset to 0 when a new category opens.
                            iCounter = iCounter + 1
                        End If
                    End If
NextRow:
                    iCntr = iCntr + 1
                End While

                ' The last open category is closed here. If every row was UN or row 2 was blank,
                ' xmlnew is Nothing and the section stays empty.
                If Not xmlnew Is Nothing Then
                    If Not xmlnew_x Is Nothing Then
                        xmlatr = mJalvotecMainIndex.CreateAttribute("JalvotecBookCnt")
                        xmlatr.Value = CStr(iCounter + 1)
                        xmlnew.Attributes.SetNamedItem(xmlatr)
                        ' The pending book is already the last child of the category, so appending
                        ' it again leaves it in place.
                        xmlnew.AppendChild(xmlnew_x)
                        xmlnew_x = Nothing
                    End If
                    xmlnode.AppendChild(xmlnew)
                End If

            End With

            Return (0)
        Catch ex As Exception
            ' As in AddChapterNodesOHM, the section attached before the loop stays in the document
            ' after a failure.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "JalvotecAddChapterNodes:" + ex.Message + "処理を終了します。")
            Return (-1)
        End Try

    End Function
    ''' <summary>
    ''' Builds the MM indexes from the first sheet of the workbook at m_InFileMM. Each step runs
    ''' only if the one before it returned 0, and Excel is late-bound through CreateObject, so calls
    ''' on oXL are resolved at run time.
    ''' </summary>
    Private Function CreateMainMMHTML() As Integer
        Dim oXL As Object
        Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook
        Dim mSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim Status As Integer

        Try
            oXL = CreateObject("Excel.Application")
            oXL.Workbooks.Open(m_InFileMM)
            ' After Open, the opened workbook is the active one. Worksheets is 1-based, so index 1
            ' is the first sheet.
            oWorkbook = oXL.ActiveWorkbook
            mSheet = oWorkbook.Worksheets(1)

            Status = CheckDataExistsMM(mSheet)
            ' Returning here still runs the Finally block, so every early exit closes the workbook
            ' and Excel.
            If Status <> 0 Then
                Return (-1)
            End If

            m_MMCategories.Length = 0
            Status = AddCategoryNodeMM(mSheet, m_MMCategories)
            If Status <> 0 Then
                Return (-1)
            End If

            Status = AddChapterNodesMM(mSheet)
            If Status <> 0 Then
                Return (-1)
            End If

            ' The Jalvotec steps start only after the first three have succeeded, and the index is
            ' created before the two add steps read the same sheet.
            Status = JalvotecCreateInstanceIndexMM()
            If Status <> 0 Then
                Return (-1)
            End If

            Status = JalvotecAddCategoryNodeMM(mSheet)
            If Status <> 0 Then
                Return (-1)
            End If

            Status = JalvotecAddChapterNodesMM(mSheet)
            If Status <> 0 Then
                Return (-1)
            End If

            Return (0)
        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CreateMainMMHTML:" & ex.Message & "処理を終了します。")
            Return (-1)
        Finally
            ' With alerts off, Close does not stop on a save prompt. Quit ends the Excel instance
            ' started by CreateObject, also when the workbook could not be opened.
            If oXL IsNot Nothing Then oXL.DisplayAlerts = False
            If oWorkbook IsNot Nothing Then oWorkbook.Close()
            If oXL IsNot Nothing Then oXL.Application.Quit()
            oWorkbook = Nothing
            oXL = Nothing
        End Try
    End Function
End Class
