' Holds the program's shared global state, sets up the main form and supplies small helpers used
' across the tool. Folder and file paths, CSV row buffers with their row counts, a message list
' and XML tag names are all Public module members, so any form or module can read or change them.
' Main creates frmMain and runs it. Messages are collected with AddMessage and merged for display
' with ArrangeMessage. GetSeparatedRec, SetQty and GetBookInfoFromOHMExcelFile turn raw text
' lines, quantity strings and file names into usable values.
Option Explicit On
Imports System.IO
Module basJalvotec
    Public fMainForm As frmMain
    Public PubPathName As String
    Public PubFrmCaption As String
    Public AftamaINI As String
    'Begin 190910
    Public Const ReferUnitFile = "RefertoUnit.csv"
    Public Const ChapterListFile = "Chapter.csv"
    Public Const PLFile = "PL.csv"
    Private Const DBLen As Integer = 255
    Public m_PLFolder As String    'Parts List Folder
    Public m_SRC As String
    Public m_OutFolder As String
    Public m_OHXLSFiles() As String
    Public m_MMXMLFiles() As String
    Public m_MMPDFFiles() As String
    Public m_illustFolder As String
    Public m_MappingFile As String
    Public m_ChapterCSV As String
    Public m_PDFFolders As basCommon.FolderList
    ''' <summary>
    ''' One collected message. Type holds a MsgBoxStyle value, which ArrangeMessage uses to choose
    ''' the prefix written before Description.
    ''' </summary>
    Public Structure msg
        Dim MName As String
        Dim ErrNum As Integer
        Dim Type As Integer
        Dim Description As String
    End Structure
    ''' <summary>
    ''' Length counts the filled entries of msg_Dat. AddMessage keeps the array at exactly Length
    ''' slots, so loops should run from 0 to Length - 1.
    ''' </summary>
    Public Structure Msgs
        Dim Length As Integer
        Dim msg_Dat() As msg
    End Structure
    Public Errs As Msgs
    Public m_CAMPAIGNFILE As String
    Public m_CampaignSRC As String
    Public m_CHKPDF As String
    Public m_PDFFolder As String
    ''' <summary>
    ''' Each CSV row structure has an array field that stays Nothing until Initialize is called.
    ''' Initialize sizes the array to the column count of its file and fills every column with "".
    ''' This one has two columns.
    ''' </summary>
    Public Structure m_Mappingcsv_dat
        Dim strItem() As String
        Sub Initialize()
            ReDim strItem(1)
            strItem(0) = ""
            strItem(1) = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Chapter rows have eight columns, indices 0 to 7.
    ''' </summary>
    Structure m_Chaptercsv_dat
        Dim strItem() As String
        Sub Initialize()
            ReDim strItem(7)
            For i As Long = 0 To 7
                strItem(i) = ""
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Unit rows have a single column.
    ''' </summary>
    Structure m_Unitcsv_dat
        Dim strItem() As String
        Sub Initialize()
            ReDim strItem(0)
            strItem(0) = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Parts-list rows have 25 columns, indices 0 to 24.
    ''' </summary>
    Public Structure m_PLcsv_dat
        Dim strItem() As String
        Sub Initialize()
            ReDim strItem(24)
            For i As Long = 0 To 24
                strItem(i) = ""
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Derived-book rows have six columns, indices 0 to 5.
    ''' </summary>
    Public Structure m_DerivedBooksCSV_dat
        Dim strItem() As String
        Sub Initialize()
            ReDim strItem(5)
            For i As Long = 0 To 5
                strItem(i) = ""
            Next
        End Sub
    End Structure
    Public m_OHXLSFolder As String
    Public m_UnitBookList As String
    ''' <summary>
    ''' Each row array below is paired with a _cnt field that holds how many rows are in use. Code
    ''' that fills an array must update its count as well.
    ''' </summary>
    Public m_MappingCSV() As m_Mappingcsv_dat
    Public m_MappingCSV_cnt As Long
    Public m_ChapterFCSV() As m_Chaptercsv_dat
    Public m_ChapterFCSV_cnt As Long
    Public m_UnitCSV() As m_Unitcsv_dat
    Public m_UnitCSV_cnt As Long
    Public m_PLcsv() As m_PLcsv_dat
    Public m_PLcsv_cnt As Long
    Public m_DerivedBooksCSV() As m_DerivedBooksCSV_dat
    Public m_DerivedBooksCSV_cnt As Long
    Public m_Index_rec() As String
    Public m_Index_cnt As Long
    Public m_OutPL_Rec() As String
    Public m_OutPL_cnt As Long
    Public m_OutLink_Recs() As String
    Public m_OutLink_cnt As Long
    Public m_OutRef_Recs() As String
    Public m_OutRef_cnt As Long
    Public m_OutReferenceBook_Recs() As String
    Public m_OutReferenceBook_cnt As Long
    'End 190910
    Public Structure DBItems
        Dim Length As Integer
        Dim fields() As String
    End Structure
    Public Structure SeriesItems
        Dim Length As Integer
        Dim SeriesID() As String
        Dim JA_DATA() As String
        Dim EN_DATA() As String
        Dim ZH_DATA() As String
    End Structure
    Public Structure OHMPageInfo
        Dim BookID As String
        Dim PDF As String
    End Structure
    Public Structure OHMPages
        Dim OHMPage() As OHMPageInfo
        Dim Length As Integer
    End Structure

#Region "旧krcmod.basから移された変数"

    Public Structure OHMInfo
        Dim BookID As String
        Dim LinkModel As String
        Dim BookTitle As String
        Dim Language As String
    End Structure
    '#####ADD Start 2019/09/25
    Structure LanguageData
        Dim JA_DATA As String
        Dim EN_DATA As String
    End Structure
    Structure LanguageDatas
        Dim LD() As LanguageData
        Dim Length As Integer
    End Structure
#End Region


    '#####ADD End 2019/09/25
    Public Structure Items
        Dim Length As Integer
        Dim Item() As String
    End Structure

    Public Const TitleTag As String = "title"
    Public Const JA_TitleTag As String = "ja_title"
    Public Const EN_TitleTag As String = "en_title"
    Public Const ZH_TitleTag As String = "zh_title"
    Public Const sectionTag As String = "Section"
    Public Const ChapterTag As String = "Chapter"
    '#####ADD Start 2019/08/31
    Public Const ChapterItemTag As String = "ChapterItem"
    Public Const CategoryTag As String = "Category"
    Public Const CategoryItemTag As String = "CategoryItem"
    Public Const JPCategoryTag As String = "JP_CATEGORY" '#####ADD 2019/09/11
    Public Const ENCategoryTag As String = "EN_CATEGORY" '#####ADD 2019/09/11
    Public Const ZHCategoryTag As String = "ZH_CATEGORY" '#####ADD 2019/09/11
    '#####ADD Start 2019/09/04
    Public Const ModelListTag As String = "MODELList"
    Public Const ModelTag As String = "MODEL"
    Public Const ModelCodeTag As String = "MODELCode"
    Public Const id_cTag As String = "id_c"
    Public Const id_bTag As String = "id_b"
    Public Const id_pTag As String = "id_p"
    '#####ADD End 2019/09/04
    Public Const SeriesTag As String = "Series"
    Public Const ProductCategoryTag As String = "ProductCategory"
    Public Const JalvotecBookCodeTag As String = "JalvotecBookCode"
    Public Const JalvotecBookIDTag As String = "JalvotecBookID"
    Public Const BookCodeTag As String = "BookCode"
    Public Const UnitFullLinkTag As String = "UnitFullLink"
    Public Const UpLoadDateTag As String = "UpLoadDate"
    Public Const ReUpLoadDateTag As String = "ReUpLoadDate"
    Public Const JA_SNOTag As String = "JA_SNO"
    Public Const EN_SNOTag As String = "EN_SNO"
    Public Const ZH_SNOTag As String = "ZH_SNO"
    Public Const JalvotecBookCntTag As String = "JalvotecBookCnt"
    Public Const BookCntTag As String = "BookCnt"
    Public Const CategoryIDTag As String = "CategoryID"
    Public Const UpdateTag As String = "Update"
    Public Const NEWSIDTag As String = "NEWSID"
    Public Const CntTag As String = "CNT"
    Public Const NEWSFILETag As String = "NEWSFILE"
    Public Const LanguageTag As String = "LANG"
    Public Const SeriesIDTag As String = "SeriesID"
    Public Const RemarksTag As String = "Rmarks"
    Public Const JA_PublishedTag As String = "JA_Published"
    Public Const EN_PublishedTag As String = "EN_Published"
    Public Const ZH_PublishedTag As String = "ZH_Published"

    ''' <summary>
    ''' Stores the new main form in fMainForm so other code can reach it. Application.Run then
    ''' blocks until that form closes.
    ''' </summary>
    Public Sub Main()
        fMainForm = New frmMain
        Application.Run(fMainForm)
    End Sub

    ''' <summary>
    ''' Builds AMsgs in three parts: every FMsgs line, then each wMsgs entry with a severity prefix,
    ''' then every EMsgs line. For example, two FMsgs lines, one Critical message and one EMsgs line
    ''' give four entries, and index 2 begins with "警告！". FMsgs and EMsgs must be allocated arrays.
    ''' If not, UBound fails, the handler returns the error number, and AMsgs holds only the lines
    ''' added so far. It returns 0 on success.
    ''' </summary>
    Public Function ArrangeMessage(ByRef wMsgs As Msgs, ByRef FMsgs() As String, ByRef EMsgs() As String, ByRef AMsgs() As String) As Integer

        On Error GoTo L0
        ArrangeMessage = 0

        Dim i As Integer
        Dim j As Integer
        Dim Prefix As String

        j = 0
        ' Allocates AMsgs before any ReDim Preserve, so it exists even if FMsgs has no elements.
        ReDim AMsgs(j)
        For i = 0 To UBound(FMsgs)
            ReDim Preserve AMsgs(j)
            AMsgs(j) = FMsgs(i)
            j = j + 1
        Next

        For i = 0 To wMsgs.Length - 1
            ReDim Preserve AMsgs(j)
            Select Case wMsgs.msg_Dat(i).Type
                Case MsgBoxStyle.Critical
                    ' ChrW(12288) is the full-width ideographic space, which separates the prefix
                    ' from the text.
                    Prefix = "警告！" + ChrW(12288)
                Case MsgBoxStyle.Question
                    Prefix = "問い合わせ？" + ChrW(12288)
                Case MsgBoxStyle.Exclamation
                    Prefix = "注意！" + ChrW(12288)
                Case MsgBoxStyle.Information
                    Prefix = "情報！" + ChrW(12288)
                ' Any other Type value, including 0, adds the description with no prefix.
                Case Else
                    Prefix = ""
            End Select
            AMsgs(j) = Prefix + wMsgs.msg_Dat(i).Description
            j = j + 1
        Next

        For i = 0 To UBound(EMsgs)
            ReDim Preserve AMsgs(j)
            AMsgs(j) = EMsgs(i)
            j = j + 1
        Next
        Exit Function
L0:
        ArrangeMessage = Err.Number
        Err.Clear()
        Exit Function

    End Function
    ''' <summary>
    ''' Grows msg_Dat to Length + 1 slots and fills the new last slot, then increments Length.
    ''' Starting from Length 0, the message lands in msg_Dat(0) and Length becomes 1. A non-numeric
    ''' ErrNum makes CInt throw and returns the error number. In that case the slot has already been
    ''' added but Length is unchanged. It returns 0 on success.
    ''' </summary>
    Public Function AddMessage(ByRef wMSG As Msgs, ByRef ErrNum As String, ByRef Etype As Integer, ByRef msg As String) As Integer
        Try
            AddMessage = 0

            ReDim Preserve wMSG.msg_Dat(wMSG.Length)

            wMSG.msg_Dat(wMSG.Length).Description = msg
            wMSG.msg_Dat(wMSG.Length).ErrNum = CInt(ErrNum)
            wMSG.msg_Dat(wMSG.Length).Type = Etype
            wMSG.Length = wMSG.Length + 1
        Catch ex As Exception
            AddMessage = Err.Number
        End Try
    End Function

    ''' <summary>
    ''' Returns -1, with a message in msg, when Rec is empty or only spaces. Otherwise it passes Rec
    ''' to CtlDQ with mode 2 for COSC "0" and mode 1 for "1" or any other value. Any runtime error
    ''' returns its number, with the description placed in msg.
    ''' </summary>
    Public Function GetSeparatedRec(ByRef Rec As String, ByRef COSC As String, ByRef Aray() As String, ByRef msg As String) As Integer
        On Error GoTo L0
        GetSeparatedRec = 0

        msg = ""
        ' Trim means a record of only spaces counts as zero length.
        If Len(Trim(Rec)) = 0 Then
            msg = "レコード長がゼロです。"
            GetSeparatedRec = -1
            Exit Function
        End If

        Select Case COSC
            Case "0"   ',区切り
                Call CtlDQ(Rec, 2, Aray)
            Case "1"   'Tab区切り
                Call CtlDQ(Rec, 1, Aray)
            Case Else
                Call CtlDQ(Rec, 1, Aray)
        End Select

        Exit Function
L0:     'Errからエラー取得
        If Err.Number <> 0 Then
            msg = Err.Description
            GetSeparatedRec = Err.Number
        End If
        Err.Clear()
        Exit Function

    End Function
    ''' <summary>
    ''' Looks for "SET" first, then "AR", both case-sensitive. "2 SET" gives Qty "2" and showQty "2
    ''' SETS". "1SET" gives "1" and "1 SET". A string containing "AR" is shown unchanged with Qty
    ''' "0". Anything else is copied to both outputs.
    ''' </summary>
    Public Sub SetQty(ByRef InQty As String, ByRef showQty As String, ByRef Qty As String)
        If InStr(InQty, "SET") > 0 Then
            Qty = Trim(Mid(InQty, 1, InStr(InQty, "SET") - 1))
            ' CShort throws when the text before "SET" is not a number. Nothing here handles that
            ' error, so the exception reaches the caller.
            If CShort(Qty) > 1 Then
                showQty = Qty + Space(1) + "SETS"
            Else
                showQty = Qty + Space(1) + "SET"
            End If
        ElseIf InStr(InQty, "AR") > 0 Then
            showQty = InQty
            Qty = "0"
        Else
            showQty = InQty
            Qty = InQty
        End If
    End Sub
    ''' <summary>
    ''' Splits the file name without its extension on "_". For "AB12EN_M100_Title.xlsx": BookID
    ''' "AB12EN", LinkModel "M100", BookTitle "Title", Language "EN" (the last two characters of
    ''' BookID). Fewer than three parts leaves every field empty. Parts after the third are dropped,
    ''' so a title containing "_" is cut short.
    ''' </summary>
    Public Function GetBookInfoFromOHMExcelFile(ByRef wFile As String) As OHMInfo
        Dim StrArray() As String

        StrArray = Split(Path.GetFileNameWithoutExtension(wFile), "_")
        If UBound(StrArray) < 2 Then
            GetBookInfoFromOHMExcelFile.BookID = ""
            GetBookInfoFromOHMExcelFile.BookTitle = ""
            GetBookInfoFromOHMExcelFile.Language = ""
            GetBookInfoFromOHMExcelFile.LinkModel = ""
            Exit Function
        End If

        GetBookInfoFromOHMExcelFile.BookID = StrArray(0)
        GetBookInfoFromOHMExcelFile.BookTitle = StrArray(2)
        GetBookInfoFromOHMExcelFile.Language = Right(StrArray(0), 2)
        GetBookInfoFromOHMExcelFile.LinkModel = StrArray(1)
    End Function

End Module
