' Keeps a set of window-geometry values and folder or file paths as plain strings and moves them
' between memory and an INI file through the Windows profile-string API. The caller sets
' INIFileName, calls LoadINIFile to fill every field from the "Settings" and "JALVOTEC" sections,
' reads or changes the properties, then calls UpdateINIFile to write each field back under the
' same key it was read from. Both public methods report failure through an integer status instead
' of throwing. All values stay strings, so any numeric parsing of the geometry is left to callers.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text

Class aftamaini
    ''' <summary>
    ''' Full path of the INI file. Both LoadINIFile and UpdateINIFile use it, so it must be set
    ''' through INIFileName before either is called.
    ''' </summary>
    Private INIFile As String
    ''' <summary>
    ''' The window geometry is held as text exactly as read from the file. When a key is absent,
    ''' LoadINIFile supplies "1000" for left and top and "6500" for width and height.
    ''' </summary>
    Private wMainLeft As String
    Private wMainTop As String
    Private wMainWidth As String
    Private wMainHeight As String
    ''' <summary>
    ''' Each path field below maps to exactly one key in the "JALVOTEC" section. A key missing from
    ''' the file loads as an empty string.
    ''' </summary>
    Private wPLFOLDER As String
    Private wAFTAMASRC As String
    Private wOHXLSFOLDER As String
    Private wUNITBOOKLIST As String
    Private wMAPPINGFILE As String
    Private wILLUSTFOLDER As String
    Private wPDFFOLDER As String
    Private wCREATEOHMXLSFOLDER As String
    Private wCREATEOHMXLSOUTFOLDER As String
    Private wCREATEMMINFOLDER As String
    Private wCREATEMMPDFFOLDER As String
    Private wCREATEMMOUTFOLDER As String
    Private wNEWSINDEXHTMLINFILE As String
    Private wNEWSINDEXHTMLOUTFOLDER As String
    Private wCREATEMAINHTMLINFILE As String
    Private wCREATEOHMMAINHTMLINFILE As String
    Private wCREATEMMMAINHTMLINFILE As String
    Private wCREATEMAINHTMLOUTFOLDER As String
    Private wCAMPAIGNFILE As String
    Private wCAMPAIGNSRC As String
    Private wPDFFOLDER2 As String
    Private wCHKPDF As String

    ''' <summary>
    ''' This declaration has no Auto modifier, so its strings are marshaled as ANSI. The two Get
    ''' declarations use Auto and therefore follow the platform default character set.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Setting this only stores the path. Nothing is read from or written to disk until LoadINIFile
    ''' or UpdateINIFile runs.
    ''' </summary>
    Public Property INIFileName() As String
        Get
            Return INIFile
        End Get
        Set(value As String)
            INIFile = value
        End Set
    End Property

    Public Property MainLeft() As String
        Get
            Return wMainLeft
        End Get
        Set(ByVal Value As String)
            wMainLeft = Value
        End Set
    End Property

    Public Property MainTop() As String
        Get
            Return wMainTop
        End Get
        Set(ByVal Value As String)
            wMainTop = Value
        End Set
    End Property

    Public Property MainWidth() As String
        Get
            Return wMainWidth
        End Get
        Set(ByVal Value As String)
            wMainWidth = Value
        End Set
    End Property

    Public Property MainHeight() As String
        Get
            Return wMainHeight
        End Get
        Set(ByVal Value As String)
            wMainHeight = Value
        End Set
    End Property

    Public Property MAPPINGFILE() As String
        Get
            Return wMAPPINGFILE
        End Get
        Set(ByVal Value As String)
            wMAPPINGFILE = Value
        End Set
    End Property

    Public Property ILLUSTFOLDER() As String
        Get
            Return wILLUSTFOLDER
        End Get
        Set(ByVal Value As String)
            wILLUSTFOLDER = Value
        End Set
    End Property

    Public Property PDFFOLDER() As String
        Get
            Return wPDFFOLDER
        End Get
        Set(ByVal Value As String)
            wPDFFOLDER = Value
        End Set
    End Property

    Public Property PLFOLDER() As String
        Get
            Return wPLFOLDER
        End Get
        Set(ByVal Value As String)
            wPLFOLDER = Value
        End Set
    End Property

    Public Property AFTAMASRC() As String
        Get
            Return wAFTAMASRC
        End Get
        Set(ByVal Value As String)
            wAFTAMASRC = Value
        End Set
    End Property

    Public Property OHXLSFOLDER() As String
        Get
            Return wOHXLSFOLDER
        End Get
        Set(ByVal Value As String)
            wOHXLSFOLDER = Value
        End Set
    End Property

    Public Property UNITBOOKLIST() As String
        Get
            Return wUNITBOOKLIST
        End Get
        Set(ByVal Value As String)
            wUNITBOOKLIST = Value
        End Set
    End Property

    Public Property CREATEOHMXLSFOLDER() As String
        Get
            Return wCREATEOHMXLSFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEOHMXLSFOLDER = Value
        End Set
    End Property

    Public Property CREATEOHMXLSOUTFOLDER() As String
        Get
            Return wCREATEOHMXLSOUTFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEOHMXLSOUTFOLDER = Value
        End Set
    End Property

    Public Property CREATEMMINFOLDER() As String
        Get
            Return wCREATEMMINFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEMMINFOLDER = Value
        End Set
    End Property

    Public Property CREATEMMPDFFOLDER() As String
        Get
            Return wCREATEMMPDFFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEMMPDFFOLDER = Value
        End Set
    End Property

    Public Property CREATEMMOUTFOLDER() As String
        Get
            Return wCREATEMMOUTFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEMMOUTFOLDER = Value
        End Set
    End Property

    Public Property NEWSINDEXHTMLINFILE() As String
        Get
            Return wNEWSINDEXHTMLINFILE
        End Get
        Set(ByVal Value As String)
            wNEWSINDEXHTMLINFILE = Value
        End Set
    End Property
    Public Property NEWSINDEXHTMLOUTFOLDER() As String
        Get
            Return wNEWSINDEXHTMLOUTFOLDER
        End Get
        Set(ByVal Value As String)
            wNEWSINDEXHTMLOUTFOLDER = Value
        End Set
    End Property
    Public Property CREATEMAINHTMLINFILE() As String
        Get
            Return wCREATEMAINHTMLINFILE
        End Get
        Set(ByVal Value As String)
            wCREATEMAINHTMLINFILE = Value
        End Set
    End Property
    Public Property CREATEOHMMAINHTMLINFILE() As String
        Get
            Return wCREATEOHMMAINHTMLINFILE
        End Get
        Set(ByVal Value As String)
            wCREATEOHMMAINHTMLINFILE = Value
        End Set
    End Property

    Public Property CREATEMMMAINHTMLINFILE() As String
        Get
            Return wCREATEMMMAINHTMLINFILE
        End Get
        Set(ByVal Value As String)
            wCREATEMMMAINHTMLINFILE = Value
        End Set
    End Property
    Public Property CREATEMAINHTMLOUTFOLDER() As String
        Get
            Return wCREATEMAINHTMLOUTFOLDER
        End Get
        Set(ByVal Value As String)
            wCREATEMAINHTMLOUTFOLDER = Value
        End Set
    End Property


    Public Property CAMPAIGNFILE() As String
        Get
            Return wCAMPAIGNFILE
        End Get
        Set(ByVal Value As String)
            wCAMPAIGNFILE = Value
        End Set
    End Property

    Public Property CAMPAIGNSRC() As String
        Get
            Return wCAMPAIGNSRC
        End Get
        Set(ByVal Value As String)
            wCAMPAIGNSRC = Value
        End Set
    End Property

    Public Property CHKPDF() As String
        Get
            Return wCHKPDF
        End Get
        Set(ByVal Value As String)
            wCHKPDF = Value
        End Set
    End Property

    Public Property PDFFOLDER2() As String
        Get
            Return wPDFFOLDER2
        End Get
        Set(ByVal Value As String)
            wPDFFOLDER2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Every field starts as an empty string rather than Nothing, so the properties return "" until
    ''' LoadINIFile runs. Because INIFile also starts empty, calling LoadINIFile before setting
    ''' INIFileName returns -2.
    ''' </summary>
    Public Sub New()
        INIFile = ""
        wMainLeft = ""
        wMainTop = ""
        wMainWidth = ""
        wMainHeight = ""
        wMAPPINGFILE = ""
        wILLUSTFOLDER = ""
        wPDFFOLDER = ""
        wPLFOLDER = ""
        wAFTAMASRC = ""
        wOHXLSFOLDER = ""
        wUNITBOOKLIST = ""
        wCREATEOHMXLSFOLDER = ""
        wCREATEOHMXLSOUTFOLDER = ""
        wCREATEMMINFOLDER = ""
        wCREATEMMPDFFOLDER = ""
        wCREATEMMOUTFOLDER = ""
        wNEWSINDEXHTMLINFILE = ""
        wNEWSINDEXHTMLOUTFOLDER = ""
        wCREATEMAINHTMLINFILE = ""
        wCREATEOHMMAINHTMLINFILE = ""
        wCREATEMMMAINHTMLINFILE = ""
        wCREATEMAINHTMLOUTFOLDER = ""
        wCAMPAIGNFILE = ""
        wCAMPAIGNSRC = ""
        wCHKPDF = ""
        wPDFFOLDER2 = ""
    End Sub
    ''' <summary>
    ''' Returns 0 on success, -2 when no file name is set, -1 when the file does not exist, or the
    ''' runtime error number if a read raises an error. Fields read before such an error keep their
    ''' new values, and the later fields keep their old ones.
    ''' </summary>
    Public Function LoadINIFile() As Integer
        On Error GoTo ErrorHandler

        LoadINIFile = 0
        ' In VB a string compared with Nothing also matches "", so both an unset path and an empty
        ' path take this branch.
        If INIFile = Nothing Then
            LoadINIFile = -2
            Exit Function
        End If
        ' The existence check comes before any read. Without it the profile API would silently
        ' return defaults for a missing file, and callers could not tell that case from an empty
        ' file.
        If Not File.Exists(INIFile) Then
            LoadINIFile = -1
            Exit Function
        End If
        ' GetAftamaINI returns the default both when the key is absent and when it is present but
        ' blank. For example, "MainLeft=" in the file still gives "1000".
        wMainLeft = GetAftamaINI(INIFile, "Settings", "MainLeft", "1000")
        wMainTop = GetAftamaINI(INIFile, "Settings", "MainTop", "1000")
        wMainWidth = GetAftamaINI(INIFile, "Settings", "MainWidth", "6500")
        ' The height is stored under the key "MainHeigh", and UpdateINIFile writes that same key,
        ' so a saved height is read back correctly.
        wMainHeight = GetAftamaINI(INIFile, "Settings", "MainHeigh", "6500")
        ' Each path key has an empty default. Callers therefore see "" for any setting the file
        ' does not define.
        wMAPPINGFILE = GetAftamaINI(INIFile, "JALVOTEC", "KATOMAPPINGFILE", "")
        wILLUSTFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "KATOILLUSTFOLDER", "")
        wPDFFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "KATOPDFFOLDER", "")
        wPLFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "KATOPLFOLDER", "")
        wAFTAMASRC = GetAftamaINI(INIFile, "JALVOTEC", "KATOAFTAMASRC", "")
        wOHXLSFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "KATOOHXLSFOLDER", "")
        wUNITBOOKLIST = GetAftamaINI(INIFile, "JALVOTEC", "KATOUNITBOOKLIST", "")
        wCREATEOHMXLSFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMXLSFOLDER", "")
        wCREATEOHMXLSOUTFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMXLSOUTFOLDER", "")
        wCREATEMMINFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMMINFOLDER", "")
        wCREATEMMPDFFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMMPDFFOLDER", "")
        wCREATEMMOUTFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMMOUTFOLDER", "")
        wNEWSINDEXHTMLINFILE = GetAftamaINI(INIFile, "JALVOTEC", "NEWSINDEXHTMLINFILE", "")
        wNEWSINDEXHTMLOUTFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "NEWSINDEXHTMLOUTFOLDER", "")
        wCREATEMAINHTMLINFILE = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMAINHTMLINFILE", "")
        wCREATEOHMMAINHTMLINFILE = GetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMMAINHTMLINFILE", "")
        wCREATEMMMAINHTMLINFILE = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMMMAINHTMLINFILE", "")
        wCREATEMAINHTMLOUTFOLDER = GetAftamaINI(INIFile, "JALVOTEC", "CREATEMAINHTMLOUTFOLDER", "")
        wCAMPAIGNFILE = GetAftamaINI(INIFile, "JALVOTEC", "CAMPAIGNFILE", "")
        wCAMPAIGNSRC = GetAftamaINI(INIFile, "JALVOTEC", "CAMPAIGNSRC", "")
        wCHKPDF = GetAftamaINI(INIFile, "JALVOTEC", "KATOCHKPDF", "")
        wPDFFOLDER2 = GetAftamaINI(INIFile, "JALVOTEC", "KATOPDFFOLDER2", "")
        ' This exit keeps the success path from falling into the handler, which would otherwise
        ' run with Err.Number of 0 and leave the result at 0.
        Exit Function
ErrorHandler:
        ' Only a nonzero error number replaces the result. Clearing it stops the error from
        ' surviving into the caller's own Err state.
        If Err.Number Then
            LoadINIFile = Err.Number
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Writes all fields back in the same section and key layout LoadINIFile reads. Unlike
    ''' LoadINIFile, it does not check INIFile or whether the file exists, and the Boolean from each
    ''' SetAftamaINI call is discarded. The result is therefore 0 unless a call raises a runtime
    ''' error, in which case the handler returns that error number.
    ''' </summary>
    Public Function UpdateINIFile() As Integer
        On Error GoTo ErrorHandler

        UpdateINIFile = 0
        ' The writes run one after another with no rollback. If one raises an error, keys already
        ' written stay changed in the file and the remaining keys are left untouched.
        SetAftamaINI(INIFile, "Settings", "MainLeft", wMainLeft)
        SetAftamaINI(INIFile, "Settings", "MainTop", wMainTop)
        SetAftamaINI(INIFile, "Settings", "MainWidth", wMainWidth)
        SetAftamaINI(INIFile, "Settings", "MainHeigh", wMainHeight)
        ' The key names here must match those in LoadINIFile exactly. Renaming a key in only one
        ' method would make the value stop round-tripping.
        SetAftamaINI(INIFile, "JALVOTEC", "KATOMAPPINGFILE", wMAPPINGFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOILLUSTFOLDER", wILLUSTFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOPDFFOLDER", wPDFFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOPLFOLDER", wPLFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOAFTAMASRC", wAFTAMASRC)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOOHXLSFOLDER", wOHXLSFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOUNITBOOKLIST", wUNITBOOKLIST)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMXLSFOLDER", wCREATEOHMXLSFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMXLSOUTFOLDER", wCREATEOHMXLSOUTFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMMINFOLDER", wCREATEMMINFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMMPDFFOLDER", wCREATEMMPDFFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMMOUTFOLDER", wCREATEMMOUTFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "NEWSINDEXHTMLINFILE", wNEWSINDEXHTMLINFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "NEWSINDEXHTMLOUTFOLDER", wNEWSINDEXHTMLOUTFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMAINHTMLINFILE", wCREATEMAINHTMLINFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEOHMMAINHTMLINFILE", wCREATEOHMMAINHTMLINFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMMMAINHTMLINFILE", wCREATEMMMAINHTMLINFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "CREATEMAINHTMLOUTFOLDER", wCREATEMAINHTMLOUTFOLDER)
        SetAftamaINI(INIFile, "JALVOTEC", "CAMPAIGNFILE", wCAMPAIGNFILE)
        SetAftamaINI(INIFile, "JALVOTEC", "CAMPAIGNSRC", wCAMPAIGNSRC)
        SetAftamaINI(INIFile, "JALVOTEC", "KATOCHKPDF", wCHKPDF)
        ' This is the last write. Once it returns, every field has been written, in the same order
        ' LoadINIFile reads them.
        SetAftamaINI(INIFile, "JALVOTEC", "KATOPDFFOLDER2", wPDFFOLDER2)
        Exit Function
ErrorHandler:
        If Err.Number Then
            UpdateINIFile = Err.Number
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Reads one key into a 1024-character buffer. It passes "" as the API default so that a zero
    ''' return length can be mapped to strDefault here. Values longer than the buffer come back
    ''' truncated, because the API copies at most nSize minus one characters plus a terminator.
    ''' </summary>
    Private Function GetAftamaINI(ByVal strFileName As String, ByVal strSectionName As String, ByVal strKeyName As String, ByVal strDefault As String) As String
        Dim A As Long
        Dim Tmp As StringBuilder = New StringBuilder

        GetAftamaINI = ""
        ' The capacity is set before the call because the same number is passed as nSize, which
        ' tells the API how much room the buffer has.
        Tmp.Capacity = 1024
        A = GetPrivateProfileString(strSectionName, strKeyName, "", Tmp, Tmp.Capacity, strFileName)
        ' The API returns the number of characters copied. For example, "MainTop=250" gives A = 3
        ' and the result "250". An absent key gives A = 0 and the result strDefault.
        If A > 0 Then
            GetAftamaINI = Tmp.ToString
        Else
            GetAftamaINI = strDefault
        End If
    End Function
    ''' <summary>
    ''' Wraps WritePrivateProfileString and turns its integer result into a Boolean through the
    ''' implicit conversion Option Strict Off allows. A nonzero result becomes True and 0 becomes
    ''' False.
    ''' </summary>
    Private Function SetAftamaINI(ByVal strFileName As String, ByVal strSectionName As String, ByVal strKeyName As String, ByVal strValue As String) As Boolean
        Dim A As Integer
        ' The value is passed straight through. A property that was set to Nothing reaches the API
        ' as a null string, and the API then deletes that key instead of writing an empty value.
        A = WritePrivateProfileString(strSectionName, strKeyName, strValue, strFileName)
        Return A
    End Function
End Class
