' Opens the input workbook in Excel through late binding, takes its first worksheet and runs a
' fixed chain of builder functions. The chain builds an XML index document, checks that the sheet
' has data, adds category, chapter and NEWS nodes, and then runs a second index, category and
' chapter build. Every builder returns 0 on success. The first nonzero result stops the chain with
' -1. The shared mInstanceIndex document is created by CreateInstanceIndex, so the node builders
' that follow depend on it running first. DeleteFolder and CreateFolder report failure as an error
' number rather than throwing.
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Partial Public Class frmCreateMainHTML
    Inherits System.Windows.Forms.Form

    Public Function DeleteFolder(ByVal Folder As String, ByVal force As Boolean) As Integer

        ' 関数名:DeleteFolder
        ' 機能  :指定されたフォルダーを削除する
        ' 返り値:Integer
        '        0:正常終了
        '        0以外:エラー発生

        On Error Resume Next

        Dim fso As Object

        ' ファイル操作オブジェクトの生成
        fso = CreateObject("Scripting.FileSystemObject")


        If force Then
            ' 読み取り専用ファイルも削除する
            fso.DeleteFolder(Folder, True)
        Else
            ' 読み取り専用ファイルは削除しない
            fso.DeleteFolder(Folder, False)
        End If


        ' Because On Error Resume Next suppresses every error, a caller sees a failure only
        ' through this Err.Number. It is cleared afterwards so it does not affect later checks.
        DeleteFolder = Err.Number
        Err.Clear()

        ' オブジェクトの解放
        fso = Nothing

    End Function

    Public Function CreateFolder(ByVal Folder As String) As Integer
        '関数名: CreateFolder
        ' 機能  : 指定されたフォルダーを作成する
        '        指定されたフォルダーが存在しない場合、
        '        上位ディレクトリ含めて作成する
        ' 返り値:Integer
        '        0:正常終了
        '        0以外:エラー発生

        On Error GoTo Error_CreateFolder

        Dim fso As Object

        ' Set to 0 up front so that the normal path ends at Exit Function with a success code.
        CreateFolder = 0

        ' ファイル操作オブジェクトの生成
        fso = CreateObject("Scripting.FileSystemObject")

        ' CreateDirectory creates every missing parent folder and does nothing if the folder
        ' already exists. If it throws, control jumps to Error_CreateFolder.
        System.IO.Directory.CreateDirectory(Folder)

        ' オブジェクトの解放
        fso = Nothing

        ' Keeps the success path from falling through into the error label.
        Exit Function

Error_CreateFolder:

        ' On the error path, Err.Number becomes the return value and is then cleared.
        If Err.Number <> 0 Then
            CreateFolder = Err.Number
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Returns 0 only when all eight builder calls below return 0. Otherwise it returns -1.
    ''' </summary>
    Private Function CreateMainHTML() As Integer

        '**********************************************
        ' 初期処理
        '**********************************************

        Dim oXL As Object

        Dim oWB As Workbook
        Dim oWS As Worksheet
        Dim iRC As Integer

        'エラートラップセット
        Try

            '**********************************************
            ' メイン処理
            '**********************************************

            'Excelオブジェクトの生成
            oXL = CreateObject("Excel.Application")

            '指定されたファイルを開く
            oXL.Workbooks.Open(m_InFile)

            'ワークブックオブジェクトのセット
            oWB = oXL.ActiveWorkbook

            'ワークシートオブジェクトのセット
            oWS = oWB.Worksheets(1)

            'XMLインデックス情報作成
            iRC = CreateInstanceIndex()
            ' Any nonzero step code returns -1 immediately, and the Finally block still closes the
            ' workbook and quits Excel.
            If iRC <> 0 Then
                Return -1
            End If

            iRC = CheckDataExists(oWS)
            If iRC <> 0 Then
                Return -1
            End If

            'カテゴリーノードの追加
            m_Categories.Length = 0
            ' m_Categories is reset to zero length just above, so nothing from an earlier run
            ' carries into what AddCategoryNode collects.
            iRC = AddCategoryNode(oWS, m_Categories)
            If iRC <> 0 Then
                Return -1
            End If

            'チャプターノードの追加
            iRC = AddChapterNodes(oWS)
            If iRC <> 0 Then
                Return -1
            End If

            'NEWSノードの追加
            iRC = AddNEWSChapterNode()
            If iRC <> 0 Then
                Return -1
            End If

            'XMLインデックス情報作成
            iRC = JalvotecCreateInstanceIndex()
            If iRC <> 0 Then
                Return -1
            End If

            'カテゴリーノードの追加
            iRC = JalvotecAddCategoryNode(oWS)
            If iRC <> 0 Then
                Return -1
            End If

            'チャプターノードの追加
            iRC = JalvotecAddChapterNodes(oWS)
            If iRC <> 0 Then
                Return -1
            End If

            Return 0

        Catch ex As Exception
            ' Any exception is logged and becomes -1.
            basJalvotec.AddMessage(basJalvotec.Errs, "0", MsgBoxStyle.Critical, "CreateMainHTML:" & ex.Message & "処理を終了します。")
            Return -1
        Finally
            ' Turning alerts off before Close stops Excel from showing a dialog, such as a save
            ' prompt, that would block an unattended shutdown.
            If oXL IsNot Nothing Then
                'エラーの時もアラートを表示させない
                oXL.DisplayAlerts = False
            End If

            If oWB IsNot Nothing Then
                'ドキュメントを閉じる
                oWB.Close()
            End If

            If oXL IsNot Nothing Then
                'アプリケーションの終了
                oXL.Application.Quit()
            End If

            ' Dropping both references after Quit lets the Excel process be released.
            oWB = Nothing
            oXL = Nothing

        End Try

    End Function

    '*** chapter *********************************************************
    ' 機能  : インデックスノードの作成
    ' 返り値:
    '        Integer
    '          0:正常終了
    '         -1:エラー発生
    '********************************************************************
    Private Function CreateInstanceIndex() As Integer
        Try

            '宣言
            Dim CR As Xml.XmlProcessingInstruction

            ' Creates a fresh document, replacing whatever mInstanceIndex held before, so each run
            ' starts from an empty index.
            mInstanceIndex = New XmlDocument

            Dim oNode As XmlNode
            Dim AttributeProcess As XmlAttribute

            oNode = mInstanceIndex.CreateElement("BOOK")

            ' SetNamedItem adds the attribute, or replaces an existing one with the same name, on
            ' the BOOK element.
            AttributeProcess = mInstanceIndex.CreateAttribute("title")
            AttributeProcess.Value = "サンプル工業Webパーツリスト"
            oNode.Attributes.SetNamedItem(AttributeProcess)

            AttributeProcess = mInstanceIndex.CreateAttribute("en_title")
            AttributeProcess.Value = "JALVOTEC Web Parts List"
            oNode.Attributes.SetNamedItem(AttributeProcess)


            AttributeProcess = mInstanceIndex.CreateAttribute("zh_title")
            AttributeProcess.Value = "JALVOTEC Web Parts List"
            oNode.Attributes.SetNamedItem(AttributeProcess)

            mInstanceIndex.AppendChild(oNode)


            ' The declaration is created after the root element has been appended.
            CR = mInstanceIndex.CreateProcessingInstruction("xml", "version =""1.0""" & Space(1) & "encoding=""utf-8""")

            ' Inserting before child 0, which is the BOOK element, places the XML declaration
            ' first in the document, where it must appear.
            mInstanceIndex.InsertBefore(CR, mInstanceIndex.ChildNodes.Item(0))


            Return 0

        Catch ex As Exception
            ' Exceptions are logged through AddMessage with the function name and turned into -1,
            ' matching the return codes CreateMainHTML checks.
            basJalvotec.AddMessage(basJalvotec.Errs, "0", MsgBoxStyle.Critical, "CreateInstanceIndex:" & ex.Message & "処理を終了します。")
            Return -1
        End Try
    End Function


End Class
