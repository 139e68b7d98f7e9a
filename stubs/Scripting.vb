' Stand-in for Windows' scripting runtime (Scripting.FileSystemObject), which is not on this machine.
' It offers only the members the program calls and raises an exception where the runtime raises an
' error. Text is written and read as Shift_JIS, the ANSI code page of the Japanese Windows the
' program was written for.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding("Shift_JIS")

        ''' <summary>Makes the last folder of the path; its parent must exist.</summary>
        Public Function CreateFolder(Path As String) As String
            Dim folder = Local(Path)
            If Directory.Exists(folder) OrElse File.Exists(folder) Then Throw New IOException("File already exists: " & Path)
            If Not Directory.Exists(IO.Path.GetDirectoryName(folder)) Then Throw New DirectoryNotFoundException("Path not found: " & Path)
            Directory.CreateDirectory(folder)
            Return Path
        End Function

        ''' <summary>Deletes the folder with all it holds; read-only files only when Force is set.</summary>
        Public Sub DeleteFolder(FolderSpec As String, Optional Force As Boolean = False)
            Dim folder = Local(FolderSpec)
            If Not Directory.Exists(folder) Then Throw New DirectoryNotFoundException("Path not found: " & FolderSpec)
            If Force Then
                For Each name In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                    File.SetAttributes(name, FileAttributes.Normal)
                Next
            End If
            Directory.Delete(folder, True)
        End Sub

        Public Function CreateTextFile(FileName As String, Optional Overwrite As Boolean = True) As TextStream
            If Not Overwrite AndAlso File.Exists(Local(FileName)) Then Throw New IOException("File already exists: " & FileName)
            Return New TextStream(New StreamWriter(Local(FileName), False, Ansi))
        End Function

        ''' <summary>IOMode 1 reads, 2 writes anew, 8 appends; Create makes a missing file to write.</summary>
        Public Function OpenTextFile(FileName As String, Optional IOMode As Integer = 1, Optional Create As Boolean = False) As TextStream
            If IOMode = 1 Then Return New TextStream(New StreamReader(Local(FileName), Ansi))
            If Not Create AndAlso Not File.Exists(Local(FileName)) Then Throw New FileNotFoundException("File not found", FileName)
            Return New TextStream(New StreamWriter(Local(FileName), IOMode = 8, Ansi))
        End Function

        Public Sub CopyFile(Source As String, Destination As String, Optional OverWriteFiles As Boolean = True)
            File.Copy(Local(Source), Local(Destination), OverWriteFiles)
        End Sub

        ''' <summary>The program joins paths with "\"; this machine's separator may differ.</summary>
        Private Shared Function Local(path As String) As String
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly mReader As StreamReader
        Private ReadOnly mWriter As StreamWriter

        Friend Sub New(reader As StreamReader)
            mReader = reader
        End Sub

        Friend Sub New(writer As StreamWriter)
            mWriter = writer
            mWriter.NewLine = vbCrLf
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return mReader.Peek() < 0
            End Get
        End Property

        Public Function ReadLine() As String
            Return mReader.ReadLine()
        End Function

        Public Sub WriteLine(Optional Text As String = "")
            mWriter.WriteLine(Text)
        End Sub

        Public Sub Close()
            If mReader IsNot Nothing Then mReader.Close()
            If mWriter IsNot Nothing Then mWriter.Close()
        End Sub
    End Class

End Namespace
