' Reads Excel rows grouped by category (column 1), series (column 5) and model (column 9) and
' turns them into XML nodes and series lists. JalvotecAddChapterNodes walks the rows once and
' keeps one open node per level. It attaches each node to its parent only when that level's key
' changes, or after the last row, so rows of one group must be contiguous or the group is split in
' two. GetSeriesItems makes a separate pass that collects the series of a single category.
' CreateMainOHMHTML opens the OHM workbook in a late-bound Excel instance and runs a fixed chain
' of check and node-building steps on its first sheet, stopping at the first nonzero result. It
' closes Excel on every exit path. The steps share mJalvotecMainIndex, m_OHMCategories and the
' Errs message list.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmCreateMainHTML
    Inherits Form

    ''' <summary>
    ''' Builds the ProductCategory &gt; Series &gt; MODEL &gt; BookCode tree under the root of
    ''' mJalvotecMainIndex from the sheet. That document must already have a root element.
    ''' Returns 0 on success and -1 after logging a message.
    ''' </summary>
    Private Function JalvotecAddChapterNodes(ByVal xlsSheet As Excel.Worksheet) As Integer

        ' Any exception is logged with the method name and turns into -1; categories already
        ' attached to the root element before the failure stay in mJalvotecMainIndex.
        Try
            Dim mxlsSheet As Excel.Worksheet = xlsSheet

            ' Row 1 is skipped as a header. Reading stops at the first row whose trimmed column 1
            ' is empty, so a blank row in the middle of the sheet ends the whole run.
            Dim i As Integer = 2
            Dim wSeries As String
            Dim wModel As String
            ' These hold the nodes still being filled. wSeries and wModel start as Nothing, which
            ' Visual Basic string comparison treats as "", so a non-empty code in the first data
            ' row always counts as a change.
            Dim _currentCategoryNode As XmlNode
            Dim _currentSeriesNode As XmlNode
            Dim _currentModelNode As XmlNode
            Dim _currentChapterNode As XmlNode
            Dim _newAttr As XmlAttribute
            Dim wcName As String = ""
            While Len(Trim(mxlsSheet.Cells(i, 1).Text)) > 0

                ' Example: for rows A/S1/M1, A/S1/M2, B/S1/M1, row 3 only closes M1, while row 4
                ' closes M2, S1 and A in turn and then opens B.
                If Trim(mxlsSheet.Cells(i, 1).Text) <> wcName Then
                    If Not _currentCategoryNode Is Nothing Then
                        'シリーズ、機種があるときはシリーズを追加
                        If Not _currentSeriesNode Is Nothing Then
                            If Not _currentModelNode Is Nothing Then
                                If Not _currentChapterNode Is Nothing Then
                                    ' This BookCode was already appended at the end of the row
                                    ' that made it, so it is still the model's last child;
                                    ' AppendChild moves an existing child to the end, and the
                                    ' order does not change.
                                    _currentModelNode.AppendChild(_currentChapterNode)
                                    _currentChapterNode = Nothing
                                End If

                                _currentSeriesNode.AppendChild(_currentModelNode)
                                _currentModelNode = Nothing

                                _currentCategoryNode.AppendChild(_currentSeriesNode)
                                _currentSeriesNode = Nothing
                            End If
                        End If

                        'カテゴリーけがあるときはカテゴリを追加
                        mJalvotecMainIndex.DocumentElement.AppendChild(_currentCategoryNode)
                        _currentCategoryNode = Nothing

                        ' Clearing the series and model keys forces a new Series and MODEL under
                        ' the new category, even when the next row repeats the previous series or
                        ' model code.
                        wcName = ""
                        wSeries = ""
                        wModel = ""

                    End If

                    wcName = Trim(mxlsSheet.Cells(i, 1).Text)

                    _currentCategoryNode = mJalvotecMainIndex.CreateElement("ProductCategory")
                    _newAttr = mJalvotecMainIndex.CreateAttribute("CategoryID")
                    _newAttr.Value = wcName
                    _currentCategoryNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("title")
                    _newAttr.Value = mxlsSheet.Cells(i, 2).Text
                    _currentCategoryNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 3).Text
                    _currentCategoryNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 4).Text
                    _currentCategoryNode.Attributes.SetNamedItem(_newAttr)

                End If

                ' A series code that equals the previous row's code continues the open Series;
                ' only a differing value closes it or opens a new one.
                If Trim(mxlsSheet.Cells(i, 5).Text) <> wSeries Then

                    If Len(Trim(mxlsSheet.Cells(i, 5).Text)) = 0 Then
                        ' The run stops here. Categories already closed stay in
                        ' mJalvotecMainIndex, and the open category, series and model are
                        ' discarded.
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "ｼﾘｰｽﾞｺｰﾄﾞにﾃﾞｰﾀが存在しません。" & i & "行目。処理を終了します。")
                        JalvotecAddChapterNodes = -1
                        Exit Function
                    End If
                    ' The old series must be attached to its category here, before the variable is
                    ' overwritten with the new Series, or it would be dropped from the tree.
                    If Not _currentSeriesNode Is Nothing Then
                        ' シリーズに機種があるときは機種を追加
                        If Not _currentModelNode Is Nothing Then
                            If Not _currentChapterNode Is Nothing Then
                                _currentModelNode.AppendChild(_currentChapterNode)
                                _currentChapterNode = Nothing
                            End If
                            _currentSeriesNode.AppendChild(_currentModelNode)
                            _currentModelNode = Nothing
                        End If

                        ' カテゴリーにシリーズを追加
                        _currentCategoryNode.AppendChild(_currentSeriesNode)
                        _currentSeriesNode = Nothing

                        wSeries = ""
                        wModel = ""

                    End If
                    wSeries = Trim(mxlsSheet.Cells(i, 5).Text)

                    _currentSeriesNode = mJalvotecMainIndex.CreateElement("Series")
                    _newAttr = mJalvotecMainIndex.CreateAttribute("SeriesID")
                    _newAttr.Value = wSeries
                    _currentSeriesNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("title")
                    _newAttr.Value = mxlsSheet.Cells(i, 6).Text
                    _currentSeriesNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 7).Text
                    _currentSeriesNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 8).Text
                    _currentSeriesNode.Attributes.SetNamedItem(_newAttr)
                End If

                ' The MODEL group is keyed on column 9, but that code is not written to the
                ' element; only the three titles from columns 10 to 12 are.
                If Trim(mxlsSheet.Cells(i, 9).Text) <> wModel Then
                    If Len(Trim(mxlsSheet.Cells(i, 9).Text)) = 0 Then
                        AddMessage(Errs, "0", MsgBoxStyle.Critical, "図書ｺｰﾄﾞにﾃﾞｰﾀが存在しません。" & i & "行目。処理を終了します。")
                        JalvotecAddChapterNodes = -1
                        Exit Function
                    End If

                    ' Closing the model attaches it to the series that is open now, which is the
                    ' new series when the series changed on this same row.
                    If Not _currentModelNode Is Nothing Then
                        ' 機種にチャプターを追加
                        If Not _currentChapterNode Is Nothing Then
                            _currentModelNode.AppendChild(_currentChapterNode)
                            _currentChapterNode = Nothing
                        End If
                        _currentSeriesNode.AppendChild(_currentModelNode)
                        _currentModelNode = Nothing

                        wModel = ""
                    End If

                    wModel = Trim(mxlsSheet.Cells(i, 9).Text)

                    _currentModelNode = mJalvotecMainIndex.CreateElement("MODEL")
                    _newAttr = mJalvotecMainIndex.CreateAttribute("title")
                    _newAttr.Value = mxlsSheet.Cells(i, 10).Text
                    _currentModelNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 11).Text
                    _currentModelNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 12).Text
                    _currentModelNode.Attributes.SetNamedItem(_newAttr)
                End If
                ' A row with an empty column 21 still opens categories, series and models as
                ' needed, but it adds no BookCode.
                If Len(Trim(mxlsSheet.Cells(i, 21).Text)) > 0 Then
                    _currentChapterNode = mJalvotecMainIndex.CreateElement("BookCode")
                    _newAttr = mJalvotecMainIndex.CreateAttribute("JalvotecBookID")
                    _newAttr.Value = mxlsSheet.Cells(i, 13).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("id_b")
                    _newAttr.Value = mxlsSheet.Cells(i, 21).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("title")
                    _newAttr.Value = mxlsSheet.Cells(i, 18).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("en_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 19).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("zh_title")
                    _newAttr.Value = mxlsSheet.Cells(i, 20).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)

                    _newAttr = mJalvotecMainIndex.CreateAttribute("id_c")
                    ' id_c repeats the row's category code after trimming and upper-casing, so "
                    ' ab1 " becomes "AB1".
                    _newAttr.Value = StrConv(Trim(mxlsSheet.Cells(i, 1).Text), VbStrConv.Uppercase)
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("JA_SNO")
                    _newAttr.Value = mxlsSheet.Cells(i, 15).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("EN_SNO")
                    _newAttr.Value = mxlsSheet.Cells(i, 16).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("ZH_SNO")
                    _newAttr.Value = mxlsSheet.Cells(i, 17).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("UnitFullLink")
                    _newAttr.Value = mxlsSheet.Cells(i, 24).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("UpLoadDate")
                    _newAttr.Value = mxlsSheet.Cells(i, 25).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    _newAttr = mJalvotecMainIndex.CreateAttribute("ReUpLoadDate")
                    _newAttr.Value = mxlsSheet.Cells(i, 26).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)

                    _newAttr = mJalvotecMainIndex.CreateAttribute("Rmarks")
                    _newAttr.Value = mxlsSheet.Cells(i, 27).Text
                    _currentChapterNode.Attributes.SetNamedItem(_newAttr)

                    ' Only an exact "○" in column 28, after trimming, yields ○/Yes/Yes. "×", a
                    ' blank cell or any other text yields ×/No/No.
                    If Trim(mxlsSheet.Cells(i, 28).Text) = "○" Then
                        _newAttr = mJalvotecMainIndex.CreateAttribute("JA_Published")
                        _newAttr.Value = "○"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("EN_Published")
                        _newAttr.Value = "Yes"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("ZH_Published")
                        _newAttr.Value = "Yes"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    ElseIf Trim(mxlsSheet.Cells(i, 28).Text) = "×" Then
                        _newAttr = mJalvotecMainIndex.CreateAttribute("JA_Published")
                        _newAttr.Value = "×"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("EN_Published")
                        _newAttr.Value = "No"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("ZH_Published")
                        _newAttr.Value = "No"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    Else
                        _newAttr = mJalvotecMainIndex.CreateAttribute("JA_Published")
                        _newAttr.Value = "×"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("EN_Published")
                        _newAttr.Value = "No"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                        _newAttr = mJalvotecMainIndex.CreateAttribute("ZH_Published")
                        _newAttr.Value = "No"
                        _currentChapterNode.Attributes.SetNamedItem(_newAttr)
                    End If
                    ' Each BookCode is attached to its model as soon as it is built, so the
                    ' BookCodes under a model keep the sheet's row order.
                    _currentModelNode.AppendChild(_currentChapterNode)
                Else
                    ' This message does not stop the loop or change the return value; the row is
                    ' counted and reading moves on.
                    AddMessage(Errs, "0", MsgBoxStyle.Critical, "aftamaﾌﾞｯｸｺｰﾄﾞにﾃﾞｰﾀが存在しません。" & i & "行目。")
                End If
                i = i + 1
            End While

            ' After the last row, the open nodes are closed from the bottom up: BookCode into
            ' model, model into series, series into category.
            If Not _currentModelNode Is Nothing Then
                ' 機種にチャプターを追加
                If Not _currentChapterNode Is Nothing Then
                    _currentModelNode.AppendChild(_currentChapterNode)
                    _currentChapterNode = Nothing

                End If
            End If

            If Not _currentSeriesNode Is Nothing Then
                ' シリーズに機種があるときは機種を追加
                If Not _currentModelNode Is Nothing Then
                    _currentSeriesNode.AppendChild(_currentModelNode)
                    _currentModelNode = Nothing

                End If
            End If

            If Not _currentCategoryNode Is Nothing Then
                ' カテゴリーにシリーズを追加
                If Not _currentSeriesNode Is Nothing Then
                    _currentCategoryNode.AppendChild(_currentSeriesNode)
                    _currentSeriesNode = Nothing

                End If
            End If

            ' The last category is attached only here, because no later row triggers the
            ' category-change branch for it.
            mJalvotecMainIndex.DocumentElement.AppendChild(_currentCategoryNode)

            mxlsSheet = Nothing

            ' A result of 0 can still come with the per-row BookCode messages logged along the
            ' way.
            JalvotecAddChapterNodes = 0

        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "JalvotecAddChapterNodes:" & ex.Message & "処理を終了します。")
            JalvotecAddChapterNodes = -1
        End Try

    End Function

    Private Function GetSeriesItems(ByVal wCategory As String, ByVal wSheet As Excel.Worksheet) As SeriesItems

        Try
            Dim mwSheet As Excel.Worksheet = wSheet
            ' All data rows are scanned, not only the requested category's block, until the first
            ' row whose column 1 is empty.
            Dim i As Integer = 2
            Dim wSeries As String = ""
            While Len(Trim(mwSheet.Cells(i, 1).Text)) > 0
                ' Duplicates are checked only against the last series added. For category rows
                ' with series S1, S1, S2, S1 the result is S1, S2, S1, and rows of other
                ' categories in between do not reset wSeries.
                If wCategory = Trim(mwSheet.Cells(i, 1).Text) And wSeries <> Trim(mwSheet.Cells(i, 5).Text) Then
                    ' Length is both the count and the next free index: each array grows to
                    ' Length+1 elements, slot Length is filled, and then Length is incremented.
                    ReDim Preserve GetSeriesItems.SeriesID(GetSeriesItems.Length)
                    ReDim Preserve GetSeriesItems.JA_DATA(GetSeriesItems.Length)
                    ReDim Preserve GetSeriesItems.EN_DATA(GetSeriesItems.Length)
                    ReDim Preserve GetSeriesItems.ZH_DATA(GetSeriesItems.Length)
                    GetSeriesItems.SeriesID(GetSeriesItems.Length) = Trim(mwSheet.Cells(i, 5).Text)
                    GetSeriesItems.JA_DATA(GetSeriesItems.Length) = Trim(mwSheet.Cells(i, 6).Text)
                    GetSeriesItems.EN_DATA(GetSeriesItems.Length) = Trim(mwSheet.Cells(i, 7).Text)
                    GetSeriesItems.ZH_DATA(GetSeriesItems.Length) = Trim(mwSheet.Cells(i, 8).Text)
                    GetSeriesItems.Length = GetSeriesItems.Length + 1
                    wSeries = Trim(mwSheet.Cells(i, 5).text)
                End If
                i = i + 1
            End While

            mwSheet = Nothing

        Catch ex As Exception
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "GetSeriesItems:" & ex.Message & "処理を終了します。")
            ' On failure only Length is set to 0; entries already written to the arrays remain, so
            ' callers should rely on Length.
            GetSeriesItems.Length = 0
        End Try

    End Function

    Private Function CreateMainOHMHTML() As Integer
        ' Excel is held as Object, so the calls on it are late-bound and resolved at run time.
        Dim xlsApp As Object
        Dim wWorkbook As Excel.Workbook

        Try

            ' A new Excel instance is started for each call, and the Finally block quits it.
            xlsApp = CreateObject("Excel.Application")
            xlsApp.Workbooks.Open(m_InFileOHM)

            wWorkbook = xlsApp.ActiveWorkbook
            ' Only the first worksheet is read; the steps below all receive this same sheet.
            Dim wSheet As Excel.Worksheet = wWorkbook.Worksheets(1)
            Dim wRet As Integer
            ' The steps run in a fixed order, and each one must return 0 before the next starts;
            ' the two Jalvotec node steps run only after JalvotecCreateInstanceIndexOHM has
            ' succeeded.
            wRet = CheckDataExistsOHM(wSheet)
            If wRet <> 0 Then
                ' Leaving here still runs the Finally block, so the workbook is closed and Excel
                ' quits on the early exits too.
                CreateMainOHMHTML = -1 : Exit Function
            End If

            ' The category list is emptied before AddCategoryNodeOHM fills it, so entries from an
            ' earlier call are not mixed in.
            m_OHMCategories.Length = 0
            wRet = AddCategoryNodeOHM(wSheet, m_OHMCategories)
            If wRet <> 0 Then
                CreateMainOHMHTML = -1 : Exit Function
            End If

            wRet = AddChapterNodesOHM(wSheet)
            If wRet <> 0 Then
                CreateMainOHMHTML = -1 : Exit Function
            End If

            wRet = JalvotecCreateInstanceIndexOHM()
            If wRet <> 0 Then
                CreateMainOHMHTML = -1 : Exit Function
            End If

            wRet = JalvotecAddCategoryNodeOHM(wSheet)
            If wRet <> 0 Then
                CreateMainOHMHTML = -1 : Exit Function
            End If

            wRet = JalvotecAddChapterNodesOHM(wSheet)
            If wRet <> 0 Then
                CreateMainOHMHTML = -1 : Exit Function
            End If

            CreateMainOHMHTML = 0

        Catch ex As Exception
            ' Exceptions from the Excel calls or from any step end up here, and the Finally block
            ' still releases Excel afterwards.
            AddMessage(Errs, "0", MsgBoxStyle.Critical, "CreateMainOHMHTML:" & ex.Message & "処理を終了します。")
            CreateMainOHMHTML = -1
            Exit Function

        Finally
            If Not xlsApp Is Nothing Then
                ' Alerts are turned off first so that Close and Quit do not stop on an Excel
                ' dialog box waiting for a user.
                xlsApp.DisplayAlerts = False
            End If
            ' wWorkbook stays Nothing if Excel could not start or open the file, and then the
            ' close is skipped.
            If Not wWorkbook Is Nothing Then
                wWorkbook.Close()
            End If
            If Not xlsApp Is Nothing Then
                xlsApp.Application.Quit()
            End If
            wWorkbook = Nothing
            xlsApp = Nothing
        End Try
    End Function
End Class
