Imports System.Xml
Imports System.Xml.Xsl
Imports System.IO

Module basCommon
    ''' <summary>
    ''' Process access right for OpenProcess when the handle is only needed for waiting on the
    ''' process with WaitForSingleObject.
    ''' </summary>
    Public Const SYNCHRONIZE As Integer = &H100000
    Public Const INFINITE As Integer = &HFFFF

    Public intSelectfrm As Integer
    Public intSelectNum As Integer
    Public intSelectEnable As Integer

    ''' <summary>
    ''' Shell special-folder identifiers; the hex entries are 16 through 21.
    ''' </summary>
    Public Const ssfDESKTOP As Integer = 0
    Public Const ssfPROGRAMS As Integer = 2
    Public Const ssfCONTROLS As Integer = 3
    Public Const ssfPRINTERS As Integer = 4
    Public Const ssfPERSONAL As Integer = 5
    Public Const ssfFAVORITES As Integer = 6
    Public Const ssfSTARTUP As Integer = 7
    Public Const ssfRECENT As Integer = 8
    Public Const ssfSENDTO As Integer = 9
    Public Const ssfBITBUCKET As Integer = 10
    Public Const ssfSTARTMENU As Integer = 11
    Public Const ssfDESKTOPDIRECTORY As Integer = &H10
    Public Const ssfDRIVES As Integer = &H11
    Public Const ssfNETWORK As Integer = &H12
    Public Const ssfNETHOOD As Integer = &H13
    Public Const ssfFONTS As Integer = &H14
    Public Const ssfTEMPLATES As Integer = &H15

    Public Structure Recs
        Dim Rec() As String
        Dim Length As Integer
    End Structure

    ''' <summary>
    ''' Lines read from one file. GetFileRecs2 keeps Length equal to the number of elements in Recs,
    ''' and leaves Recs unallocated when no line was read.
    ''' </summary>
    Public Structure RecList
        Dim FileName As String
        Dim Recs() As String
        Dim Length As Integer
    End Structure

    Public Structure FileList1
        Dim FolderName As String
        Dim Files() As String
        Dim Length As Integer
    End Structure

    Public Structure FileInfo1
        Dim DrvInfo As String
        Dim FolderInfo As String
        Dim FileNameInfo As String
        Dim FileBaseNameInfo As String
        Dim FileExtInfo As String
    End Structure

    Public Structure FileList2
        Dim FolderName As String
        Dim Files() As FileInfo1
        Dim Length As Integer
    End Structure

    Public Structure SubFolder
        Dim Length As Integer
        Dim SubFolders() As String
    End Structure

    Public Structure FolderList
        Dim Folders() As FileList1
        Dim Length As Integer
    End Structure

    ''' <summary>
    ''' Managed mirror of the Win32 structure passed ByRef to ShellExecuteEx. Handles and pointers
    ''' are Integer, so the layout matches only a 32-bit process, and cbSize must hold the structure
    ''' size before the call.
    ''' </summary>
    Public Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As Integer
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As Integer
        Dim lpIDList As Integer
        Dim lpClass As String
        Dim hkeyClass As Integer
        Dim dwHotKey As Integer
        Dim hIcon As Integer
        ''' <summary>
        ''' ShellExecuteEx fills this with the started process handle when fMask includes
        ''' SEE_MASK_NOCLOSEPROCESS; the caller then owns it and releases it with CloseHandle.
        ''' </summary>
        Dim hProcess As Integer
    End Structure

    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer,
                                                                ByVal dwMilliseconds As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer,
                                                        ByVal bInheritHandle As Integer,
                                                        ByVal dwProcessId As Integer) As Integer
    Public Declare Function ShellExecuteEX Lib "shell32.dll" Alias "ShellExecuteEx" (ByRef SEI As SHELLEXECUTEINFO) As Integer

    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40

    ''' <summary>
    ''' Evaluated once, when the module is first used; CommonAppDataPath is this application's
    ''' shared per-machine data folder.
    ''' </summary>
    Public AftamaINIFile As String = System.Windows.Forms.Application.CommonAppDataPath & "\aftama.ini"
    Public clsAftamaini As New aftamaini()

    ''' <summary>
    ''' ANSI entry points. Each String is passed ByVal, so VB marshals it as a writable buffer,
    ''' which the callers below pre-size with null characters.
    ''' </summary>
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Public Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpPathname As String, ByVal lpPreFixString As String, ByVal uUnique As Integer, ByVal lpTempFileName As String) As Integer
    Public Declare Function SearchPath Lib "kernel32" Alias "SearchPathA" (ByVal lpPath As String, ByVal lpFileName As String, ByVal lpExtension As String, ByVal nBufferLength As Integer, ByVal lpBuffer As String, ByRef lpFilePart As Integer) As Integer

    ''' <summary>
    ''' Collapses the attribute flags to one code by testing them in a fixed priority order. Each
    ''' code equals that flag's numeric value: Normal gives 0, and -1 means none of the six matched.
    ''' Example: a file marked ReadOnly and Archive lacks the Normal bit, so the ReadOnly test wins
    ''' and 1 is returned; Archive alone yields 32. File.GetAttributes throws for a missing path.
    ''' </summary>
    Public Function GetFileAttr(ByRef FileName As String) As Integer
        Dim intAttributes As FileAttributes = File.GetAttributes(FileName)
        If (intAttributes And FileAttributes.Normal) = FileAttributes.Normal Then
            Return 0
        ElseIf (intAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            Return 1
        ElseIf (intAttributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
            Return 2
        ElseIf (intAttributes And FileAttributes.System) = FileAttributes.System Then
            Return 4
        ElseIf (intAttributes And FileAttributes.Directory) = FileAttributes.Directory Then
            Return 16
        ElseIf (intAttributes And FileAttributes.Archive) = FileAttributes.Archive Then
            Return 32
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Transforms an XML file with an XSLT stylesheet into OutFileName, indented with tabs, and
    ''' returns 0 on success. It will not overwrite an existing output whose GetFileAttr code is
    ''' read-only, hidden, system or directory; it returns that code instead. A normal or
    ''' archive-only file is overwritten.
    ''' </summary>
    Public Function LoadMSXSL2(ByRef InFileName As String, ByRef xslFileName As String, ByRef OutFileName As String,
                           ByRef param1 As String, ByRef param2 As String, ByRef param3 As String) As Integer
        ' Every failing statement is skipped, so the function runs to its end and reports trouble
        ' only through the Err.Number returned at the bottom.
        On Error Resume Next

        If File.Exists(OutFileName) Then
            Dim attr As Integer = GetFileAttr(OutFileName)
            ' Codes 0 (Normal), 32 (Archive) and -1 fall through to the transform; 1, 2, 4 and 16
            ' stop here.
            If attr > 0 And attr <> FileAttributes.Archive Then
                LoadMSXSL2 = attr
                Exit Function
            End If
        End If

        Dim xmldoc As New System.Xml.Linq.XDocument()

        xmldoc = XDocument.Load(InFileName)

        Dim wSettings As New XmlWriterSettings
        Dim sw As XmlWriter
        Dim xslt As New XslCompiledTransform()

        With wSettings
            .Indent = True
            .IndentChars = vbTab
        End With

        ' Creating the writer opens OutFileName before the stylesheet loads, so the file is
        ' created or truncated even when a later step fails.
        sw = XmlWriter.Create(OutFileName, wSettings)


        ' EnableScript lets the stylesheet carry embedded script blocks. The resolver lets it pull
        ' in included or imported stylesheets and external documents relative to its own location.
        Dim _XmlResolver As XmlUrlResolver = New XmlUrlResolver()
        Dim _ScriptingSettings As New XsltSettings()
        _ScriptingSettings.EnableScript = True
        'Load XSLT
        xslt.Load(xslFileName, _ScriptingSettings, _XmlResolver)

        ' The parameters go into the empty namespace, so the stylesheet must declare top-level
        ' xsl:param elements with exactly these names; a name it does not declare is ignored.
        Dim xsltArgument As New XsltArgumentList
        xsltArgument.AddParam("wProductCategory", "", param1)  '线缆类型
        xsltArgument.AddParam("wCategories", "", param2)  '1~12分类
        xsltArgument.AddParam("wWidth1", "", param3)  '0

        xslt.Transform(xmldoc.CreateReader(), xsltArgument, sw)
        ' Closing the writer flushes the buffered output to the file.
        sw.Close()

        LoadMSXSL2 = Err.Number

    End Function

    ''' <summary>
    ''' Same transform as LoadMSXSL2, except the second value reaches the stylesheet as wSeriesID
    ''' instead of wCategories. The two functions therefore serve stylesheets that declare different
    ''' parameter names.
    ''' </summary>
    Public Function LoadMSXSL4(ByRef InFileName As String, ByRef xslFileName As String, ByRef OutFileName As String,
                           ByRef param1 As String, ByRef param2 As String, ByRef param3 As String) As Integer
        On Error Resume Next

        LoadMSXSL4 = 0

        If File.Exists(OutFileName) Then
            Dim attr As Integer = GetFileAttr(OutFileName)
            If attr > 0 And attr <> FileAttributes.Archive Then
                LoadMSXSL4 = attr
                Exit Function
            End If
        End If

        Dim xmldoc As New System.Xml.Linq.XDocument()
        xmldoc = XDocument.Load(InFileName)

        Dim wSettings As New XmlWriterSettings
        Dim sw As XmlWriter
        Dim xslt As New System.Xml.Xsl.XslCompiledTransform()

        With wSettings
            .Indent = True
            .IndentChars = vbTab
        End With

        sw = XmlWriter.Create(OutFileName, wSettings)

        Dim _XmlResolver As XmlUrlResolver = New XmlUrlResolver()
        Dim _ScriptingSettings As New XsltSettings()
        _ScriptingSettings.EnableScript = True
        'Load XSLT
        xslt.Load(xslFileName, _ScriptingSettings, _XmlResolver)

        Dim xsltArgument As New XsltArgumentList
        xsltArgument.AddParam("wProductCategory", "", param1)  '线缆类型
        xsltArgument.AddParam("wSeriesID", "", param2)  '1~12分类
        xsltArgument.AddParam("wWidth1", "", param3)  '0

        xslt.Transform(xmldoc.CreateReader(), xsltArgument, sw)
        sw.Close()

        LoadMSXSL4 = Err.Number

    End Function

    ''' <summary>
    ''' Deletes only the files directly inside DirName; subfolders and their contents stay. A
    ''' missing folder or a file that cannot be deleted throws to the caller, and the remaining
    ''' files are left in place.
    ''' </summary>
    Public Sub DelAllFiles(ByRef DirName As String)

        Dim files() As String

        files = System.IO.Directory.GetFiles(DirName)

        For Each file As String In files
            System.IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' Creates an empty text file, replacing any existing one because the overwrite flag is True.
    ''' intError is written only on failure, so the caller must set it to 0 beforehand to tell
    ''' success from failure.
    ''' </summary>
    Sub CreateTextFile(ByRef FileName As String, ByRef intError As Integer)
        On Error Resume Next

        Dim fs As Object
        Dim newTextFile As Object
        fs = CreateObject("Scripting.FileSystemObject")
        newTextFile = fs.CreateTextFile(FileName, True)
        If Err.Number = 0 Then
            newTextFile.Close
            newTextFile = Nothing
        Else
            intError = Err.Number
            Err.Clear()
        End If
        fs = Nothing
    End Sub

    ''' <summary>
    ''' Appends each element of Recs as its own line. FileSystemObject mode 8 opens the file for
    ''' appending, and the True flag creates it when absent. Returns 0, or on any error the error
    ''' number, with its description in msg.
    ''' </summary>
    Public Function AddTextFile1(ByRef FileName As String, ByRef Recs() As String,
                             ByRef msg As String) As Integer
        On Error GoTo L0

        AddTextFile1 = 0
        Dim newTextFile As Object
        Dim fs As Object = CreateObject("Scripting.FileSystemObject")
        newTextFile = fs.OpenTextFile(FileName, 8, True)
        If Err.Number = 0 Then

            Dim i As Integer
            For i = 0 To UBound(Recs)
                newTextFile.WriteLine(Recs(i))
            Next
            newTextFile.Close()
            newTextFile = Nothing
        Else
            Err.Clear()
        End If
        fs = Nothing

        Exit Function
L0:
        If Err.Number <> 0 Then
            msg = Err.Description
            AddTextFile1 = Err.Number
        End If
        Err.Clear()
    End Function

    ''' <summary>
    ''' Escapes the five XML special characters in place. For each pair it first turns the entity
    ''' back into its character, then the character into the entity, so an existing &amp;amp; is not
    ''' doubled. Example: "a &amp;amp; b &amp; c" becomes "a &amp; b &amp; c" and then "a &amp;amp;
    ''' b &amp;amp; c". The ampersand pair must run first, or the &amp; inside entities made by
    ''' later pairs would be escaped again.
    ''' </summary>
    Public Sub xmlChgChr(ByRef TWord As String)
        Const cMAX As Integer = 4
        Dim intL As Integer
        Dim strWork, strBfr As String
        Dim aryChgChr(cMAX, 1) As String

        aryChgChr(0, 0) = "&" : aryChgChr(0, 1) = "&amp;"

        aryChgChr(1, 0) = "<" : aryChgChr(1, 1) = "&lt;"

        aryChgChr(2, 0) = ">" : aryChgChr(2, 1) = "&gt;"

        aryChgChr(3, 0) = Chr(34) : aryChgChr(3, 1) = "&quot;"

        aryChgChr(4, 0) = Chr(39) : aryChgChr(4, 1) = "&apos;"

        strWork = TWord

        Dim str1, str2 As String
        For intL = 0 To UBound(aryChgChr)
            str1 = aryChgChr(intL, 0)
            str2 = aryChgChr(intL, 1)

            ' CompareMethod.Text matches without regard to case, so "&AMP;" is also normalized to
            ' "&amp;".
            strBfr = Replace(strWork, str2, str1, 1, -1, CompareMethod.Text)
            strWork = Replace(strBfr, str1, str2, 1, -1, CompareMethod.Text)
        Next

        TWord = strWork
    End Sub

    ''' <summary>
    ''' Same escaping as xmlChgChr, but the result is returned and TWord is left unchanged.
    ''' </summary>
    Public Function xmlChgChrF(ByRef TWord As String) As String
        Const cMAX As Integer = 4
        Dim intL As Integer
        Dim strWork, strBfr As String
        Dim aryChgChr(cMAX, 1) As String

        aryChgChr(0, 0) = "&" : aryChgChr(0, 1) = "&amp;"

        aryChgChr(1, 0) = "<" : aryChgChr(1, 1) = "&lt;"

        aryChgChr(2, 0) = ">" : aryChgChr(2, 1) = "&gt;"

        aryChgChr(3, 0) = Chr(34) : aryChgChr(3, 1) = "&quot;"

        aryChgChr(4, 0) = Chr(39) : aryChgChr(4, 1) = "&apos;"

        strWork = TWord

        Dim str1, str2 As String
        For intL = 0 To UBound(aryChgChr)
            str1 = aryChgChr(intL, 0)
            str2 = aryChgChr(intL, 1)

            strBfr = Replace(strWork, str2, str1, 1, -1, CompareMethod.Text)
            strWork = Replace(strBfr, str1, str2, 1, -1, CompareMethod.Text)
        Next

        Return strWork

    End Function

    ''' <summary>
    ''' When the value starts with a double quote, removes that first character and also the last
    ''' character, whatever it is: "abc" in quotes becomes abc. Any other value is left untouched.
    ''' </summary>
    Public Sub DelDQ(ByRef strWorkBuff As String)
        If Mid(strWorkBuff, 1, 1) = Chr(34) Then
            strWorkBuff = Mid(strWorkBuff, 2, Len(strWorkBuff))
            strWorkBuff = Mid(strWorkBuff, 1, Len(strWorkBuff) - 1)
        End If

    End Sub

    ''' <summary>
    ''' Splits Rec into fields with GetStrItem (intD 1 for comma, 2 for tab) and returns them in
    ''' strOut. The first call resets GetStrItem's shared position; later calls pass True to
    ''' continue until the vbNullChar end marker. Example: "a, b" gives {"a","b"}, "a," gives
    ''' {"a",""}, and an empty Rec gives one empty field. More than 256 fields shows a message box
    ''' and ends the whole application.
    ''' </summary>
    Public Sub CtlDQ(ByRef Rec As String, ByRef intD As Integer, ByRef strOut() As String)
        Const MAXITEM = 255
        Dim strWork, strItems(MAXITEM) As String
        Dim intItem, i As Integer
        Dim intWordNum As Integer = -1

        intItem = -1
        strWork = GetStrItem(Rec, intD)

        Do While (strWork <> vbNullChar)
            intItem = intItem + 1
            If intItem > MAXITEM Then
                MsgBox("項目バッファオーバー")
                End
            End If
            strItems(intItem) = strWork
            strWork = GetStrItem(Rec, intD, True)
            intWordNum = intWordNum + 1
        Loop

        ' strOut grows one slot past each stored field, and the spare slot is dropped afterwards,
        ' leaving exactly intWordNum + 1 elements.
        ReDim strOut(0)
        If intWordNum > -1 Then
            For i = 0 To intWordNum
                strOut(UBound(strOut)) = strItems(i)
                ReDim Preserve strOut(UBound(strOut) + 1)
            Next
            If UBound(strOut) >= 0 Then
                ReDim Preserve strOut(UBound(strOut) - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the next field of Rec. idx and bte are Static, so the scan position is shared by
    ''' every caller and survives between calls. init False restarts at the first character; init
    ''' True continues. Leading spaces are skipped, unquoted fields are right-trimmed, and
    ''' vbNullChar is returned once the position is two past the end.
    ''' </summary>
    Public Function GetStrItem(ByRef Rec As String, ByRef intD As Integer, Optional ByRef init As Boolean = False) As String
        'intD = 1 comma(,)
        'intD = 2 tab(vbTab)

        Dim idx1 As Integer
        Dim chBreak As String
        Static idx As Integer
        Static bte As Integer

        If intD = 1 Then
            chBreak = ","
        ElseIf intD = 2 Then
            chBreak = vbTab
        End If

        ' 初期化
        If init = False Then
            idx = 1
            bte = Len(Rec)
        End If
        ' スペースの読み飛ばし
        For idx = idx To bte
            If Mid(Rec, idx, 1) <> " " Then Exit For
        Next
        ' A position two past the end means the last field, possibly an empty one after a trailing
        ' separator, was already returned.
        If idx > bte + 1 Then
            GetStrItem = vbNullChar
            Exit Function
        End If
        ' 区切りがカンマの場合
        If idx > bte Then
            idx = idx + 1
            GetStrItem = ""
            Exit Function
        ElseIf Mid(Rec, idx, 1) = chBreak Then
            idx = idx + 1
            GetStrItem = ""
            Exit Function
        ElseIf Mid(Rec, idx, 1) = Chr(34) Then
            idx = idx + 1
            idx1 = idx
            For idx = idx To bte
                If Mid(Rec, idx, 1) = Chr(34) Then Exit For
            Next
            If idx > bte Then
                GetStrItem = Mid(Rec, idx1)
            Else
                GetStrItem = Mid(Rec, idx1, idx - idx1)

                idx = idx + 1
                ' 次のカンマを探す
                For idx = idx To bte
                    If Mid(Rec, idx, 1) = chBreak Then Exit For
                Next
            End If
            idx = idx + 1
        Else
            ' 次のカンマを探す
            idx1 = idx
            For idx = idx To bte
                If Mid(Rec, idx, 1) = chBreak Then Exit For
            Next
            ' 文字列を取り出す
            ' 行の終わりを超えている場合
            If idx > bte Then
                GetStrItem = RTrim(Mid(Rec, idx1))
            Else
                GetStrItem = RTrim(Mid(Rec, idx1, idx - idx1))
            End If
            idx = idx + 1
        End If
    End Function

    ''' <summary>
    ''' Fills strPathName with the temp folder path from GetTempPath. The 260-null buffer gives the
    ''' API room to write, and the returned length trims off the unused part.
    ''' </summary>
    Public Sub GetTempDir(ByRef strPathName As String)
        Dim L As Integer
        Const MAX_PATH As Integer = 260
        strPathName = New String(vbNullChar, MAX_PATH)
        L = GetTempPath(MAX_PATH, strPathName)
        strPathName = Left(strPathName, L)
    End Sub

    ''' <summary>
    ''' Gets the temp folder as GetTempDir does, then has GetTempFileName make a new empty file
    ''' there with the "TIP" prefix. uUnique 0 makes the API choose an unused name and create the
    ''' file. The name is cut at the first null character after it.
    ''' </summary>
    Public Sub GetTempFile(ByRef strPathName As String, ByRef strTempFileName As String)
        Dim L As Integer
        Const MAX_PATH As Integer = 260
        strPathName = New String(vbNullChar, MAX_PATH)
        L = GetTempPath(MAX_PATH, strPathName)
        strPathName = Left(strPathName, L)

        strTempFileName = New String(vbNullChar, MAX_PATH)
        L = GetTempFileName(strPathName, "TIP", 0, strTempFileName)
        strTempFileName = Left(strTempFileName, InStr(strTempFileName, vbNullChar) - 1)
    End Sub

    ''' <summary>
    ''' Resizes MData to six elements, each 0.
    ''' </summary>
    Public Sub SVGScale(ByRef MData() As Single, ByRef wWidth As Single, ByRef wHeight As Single)
        ReDim MData(5)
    End Sub

    ''' <summary>
    ''' Finds the first opening svg tag, which may span several lines. ORec gets its text from
    ''' '&lt;' to the first '&gt;', and RecSNum and RecENum get its 1-based first and last line
    ''' numbers. Lines are joined with no separator. intError is 2 for a single blank line, 3 when
    ''' no complete tag is found, and 0 otherwise.
    ''' </summary>
    Public Sub GetSVGTagRec(ByRef Recs() As String, ByRef ORec As String, ByRef RecSNum As Integer, ByRef RecENum As Integer, ByRef intError As Integer)
        Dim i, j, k As Integer
        Dim blnStart As Boolean = False
        Dim blnEnd As Boolean = False

        ' 初期化
        ORec = ""
        RecSNum = 0
        RecENum = 0

        If UBound(Recs) = 0 And Len(Trim(Recs(0))) = 0 Then
            intError = 2
            Exit Sub
        End If

        j = UBound(Recs)
        For i = 0 To j
            If blnStart = False Then
                ' Only the first "svg" on a line is tested, and it counts only when preceded by
                ' '<'. A line like "<!DOCTYPE svg" sets intError to 3, but scanning goes on and a
                ' later success resets it to 0.
                If InStr(Recs(i), "svg") > 0 Then
                    k = InStr(Recs(i), "svg")
                    If k = 1 Then
                        intError = 3
                    ElseIf k > 1 Then
                        If Mid(Recs(i), k - 1, 1) = "<" Then
                            blnStart = True

                            RecSNum = i + 1
                            If InStr(k, Recs(i), ">") > 0 Then
                                ' The length runs from '<' to '>' inclusive: with '<' at 1, k = 2
                                ' and '>' at 10, Mid takes 10 - 2 + 2 = 10 characters.
                                ORec = Mid(Recs(i), k - 1, InStr(k, Recs(i), ">") - k + 2)
                                RecENum = i + 1
                                blnEnd = True
                                Exit For
                            Else
                                ORec = Mid(Recs(i), k - 1)
                            End If
                        Else
                            intError = 3
                        End If
                    End If
                End If
            Else
                ' Continuation line: its text up to and including the first '>' closes the tag,
                ' and a line without '>' is appended whole. Example: second and third lines <svg
                ' width="10" and height="5"> give one tag with RecSNum 2 and RecENum 3.
                If InStr(Recs(i), ">") > 0 Then
                    ORec = ORec & Mid(Recs(i), 1, InStr(Recs(i), ">"))
                    blnEnd = True
                    RecENum = i + 1

                    Exit For
                Else
                    ORec = ORec & Recs(i)
                End If
            End If
        Next

        If blnStart = False Or blnEnd = False Then
            intError = 3
        Else
            intError = 0
        End If
    End Sub

    ''' <summary>
    ''' Looks for a line holding both "&lt;!--" and "Generator:" and sets Generator to "Adobe" or
    ''' "IsoDraw", whichever word the line contains; otherwise Generator stays empty. Scanning stops
    ''' at the first line containing "&lt;svg", though a comment on that same line is checked first.
    ''' intError is set only in the blank-input case.
    ''' </summary>
    Public Sub GetSVGGenerator(ByRef Recs() As String, ByRef Generator As String, ByRef intError As Integer)
        Dim i, j As Integer

        ' 初期化
        Generator = ""

        If UBound(Recs) = 0 And Len(Trim(Recs(0))) = 0 Then
            intError = 2
            Exit Sub
        End If

        j = UBound(Recs)
        For i = 0 To j
            ' <!-- Generator: Adobe Illustrator 11.0.0, SVG Export Plug-In -->
            If InStr(Recs(i), "<!--") > 0 And InStr(Recs(i), "Generator:") > 0 Then
                If InStr(Recs(i), "Adobe") > 0 Then
                    Generator = "Adobe"
                    Exit For
                ElseIf InStr(Recs(i), "IsoDraw") > 0 Then
                    Generator = "IsoDraw"
                    Exit For
                End If
            End If

            If InStr(Recs(i), "<svg") > 0 Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes one space-separated token: the first with a colon, whose text after the colon
    ''' contains '=', and whose text after the '=' contains "ns_graphs". Example:
    ''' xmlns:graph="&amp;ns_graphs;" matches, since after ':' comes graph="&amp;ns_graphs;" and
    ''' after '=' comes "&amp;ns_graphs;".
    ''' </summary>
    Public Sub DelSVGgraphAtr(ByRef Rec As String)
        'ns_graphs:relative_startX="133" 

        Dim i As Integer
        Dim strs1(), strs2(), strs3() As String
        Dim idx As Integer = -1

        strs1 = Split(Rec, " ")
        For i = 0 To UBound(strs1)
            If InStr(strs1(i), ":") > 0 Then
                ' Index 1 is the text between the first and second colon; strs3(1) is likewise the
                ' text between the first and second '='.
                strs2 = Split(strs1(i), ":")
                If InStr(strs2(1), "=") > 0 Then
                    strs3 = Split(strs2(1), "=")
                    If InStr(strs3(1), "ns_graphs") > 0 Then
                        idx = i
                        Exit For
                    End If
                End If
            End If
        Next

        ' The record is rebuilt with one space after each kept token, so it ends in a space even
        ' when nothing was removed. Runs of spaces survive because Split keeps the empty tokens
        ' between them.
        Rec = ""
        For i = 0 To UBound(strs1)
            If i = idx Then
            Else
                Rec = Rec & strs1(i) & Space(1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads every line of FileName into Recs, growing the array by one per line. Any error, such
    ''' as a missing file, is swallowed, and the lines read so far are returned. An empty or
    ''' unopenable file gives Length 0 with Recs left Nothing.
    ''' </summary>
    Public Function GetFileRecs2(ByVal FileName As String) As RecList
        On Error GoTo L0

        With GetFileRecs2
            .FileName = FileName
            .Length = 0
        End With

        Dim fs As Object
        Dim newTextFile As Object

        fs = CreateObject("Scripting.FileSystemObject")
        newTextFile = fs.OpenTextFile(FileName)
        Do While Not newTextFile.AtEndOfStream
            ReDim Preserve GetFileRecs2.Recs(GetFileRecs2.Length)

            GetFileRecs2.Recs(GetFileRecs2.Length) = newTextFile.ReadLine()
            GetFileRecs2.Length += 1
        Loop

        newTextFile.Close()
        newTextFile = Nothing
        fs = Nothing

        Exit Function
L0:
        Err.Clear()
    End Function

End Module
