Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' Uses the program as a person does: starts it through basJalvotec.Main and, on a timer on the UI
''' thread, hands each form that opens to the test once. Message boxes are read and closed.
''' </summary>
Public Class User
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mSeen As New HashSet(Of Form)
    Private mFailure As Exception

    Public Sub Run(act As Action(Of Form))
        Dim clock = Stopwatch.StartNew()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.GetType().Name = "MessageBoxForm" Then
                        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Messages.Add(CStr(text.GetValue(f)))
                        f.Close()
                    ElseIf f.Visible AndAlso mSeen.Add(f) Then
                        ' Posted, so that a modal loop the action starts still gets timer ticks.
                        f.BeginInvoke(New MethodInvoker(Sub() Perform(act, f)))
                    End If
                Next
                ' Closes the topmost form a tick, so that each modal loop ends in its turn.
                If (mFailure IsNot Nothing OrElse clock.Elapsed.TotalSeconds > 120) AndAlso Application.OpenForms.Count > 0 Then
                    Application.OpenForms(Application.OpenForms.Count - 1).Close()
                End If
            End Sub
        timer.Start()
        Try
            basJalvotec.Main()
        Finally
            timer.Dispose()
        End Try
        If mFailure IsNot Nothing Then ExceptionDispatchInfo.Capture(mFailure).Throw()
        Assert.True(clock.Elapsed.TotalSeconds <= 120, "The program did not close; messages: " & String.Join(" | ", Messages))
    End Sub

    ''' <summary>A failing step closes the program's forms, and Run rethrows its exception.</summary>
    Private Sub Perform(act As Action(Of Form), f As Form)
        Try
            act(f)
        Catch ex As Exception
            If mFailure Is Nothing Then mFailure = ex
        End Try
    End Sub

    ''' <summary>
    ''' Starts the program, opens the dialog of the menu item, hands it to use (which presses its
    ''' buttons and closes it), then exits through File. Returns the messages shown.
    ''' </summary>
    Public Shared Function UseDialog(Of T As Form)(menu As Func(Of frmMain, ToolStripMenuItem), use As Action(Of T)) As List(Of String)
        Dim person As New User
        person.Run(Sub(f)
                       If TypeOf f Is frmMain Then
                           menu(DirectCast(f, frmMain)).PerformClick()
                           DirectCast(f, frmMain).mnuFileExit.PerformClick()
                       Else
                           use(DirectCast(f, T))
                       End If
                   End Sub)
        Return person.Messages
    End Function

    ''' <summary>The program's own settings file and folder.</summary>
    Public Shared ReadOnly Property AppData As String
        Get
            Return Application.CommonAppDataPath
        End Get
    End Property

    ''' <summary>A new empty folder for one test's files.</summary>
    Public Shared Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "CyreNexTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function
End Class
