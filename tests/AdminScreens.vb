Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Helpers for the administrator's screens: presses a control without waiting (it may raise a modal box),
''' finds open dialogs and answers message boxes (open forms under Mono), and runs the licence stand-in.
''' </summary>
Public Module AdminScreens

    ''' <summary>
    ''' BeginInvoke queues the action on the owner's UI thread and returns at once, so the test can
    ''' go on while a modal box blocks that thread. Any exception from the action is raised on the
    ''' UI thread, not here.
    ''' </summary>
    Public Sub Press(ByVal owner As Control, ByVal action As Action)
        owner.BeginInvoke(action)
    End Sub

    ''' <summary>
    ''' Invoke blocks until the function has run on the owner's thread, and its Object result is
    ''' cast back to T.
    ''' </summary>
    Public Function OnUI(Of T)(ByVal owner As Control, ByVal action As Func(Of T)) As T
        Return CType(owner.Invoke(action), T)
    End Function

    ''' <summary>
    ''' Polls every 100 ms for up to 20 seconds for a visible open form with this exact type name.
    ''' Hidden forms are skipped, so a dialog that has closed but still exists is never returned.
    ''' </summary>
    Public Function WaitForForm(ByVal typeName As String) As Form
        Dim until As Date = Now.AddSeconds(20)
        Do
            ' Enumerating OpenForms from the test thread can fail while the UI thread opens or
            ' closes a form, and the next poll simply tries again.
            Try
                Dim found As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                If found IsNot Nothing Then Return found
            Catch ex As InvalidOperationException
            End Try
            ' On timeout the failure message lists the type and visibility of every open form.
            Assert.True(Now < until, typeName & " did not open: " & String.Join(",", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & "/" & f.Visible)))
            Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>Closes the next message box with the given answer and returns its text.</summary>
    Public Function Answer(Optional ByVal result As DialogResult = DialogResult.OK) As String
        Dim box As Form = WaitForForm("MessageBoxForm")
        ' The message text is read from the box's private msgbox_text field by reflection.
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        ' Setting DialogResult on the box's own thread ends its modal loop with that result.
        box.Invoke(Sub() box.DialogResult = result)
        ' Waits up to 10 seconds for the box to hide, but returns the text whether or not it did.
        Dim until As Date = Now.AddSeconds(10)
        Do While box.Visible AndAlso Now < until
            Thread.Sleep(50)
        Loop
        Return text
    End Function

    ''' <summary>
    ''' Polls every 100 ms for up to 20 seconds. The final call returns the condition's last value,
    ''' so a condition that turns true right at the deadline still passes.
    ''' </summary>
    Public Function WaitUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(20)
        Do Until condition() OrElse Now > until
            Thread.Sleep(100)
        Loop
        Return condition()
    End Function

End Module

''' <summary>The licence service stand-in (stubs/LicenseServer) on a loopback port, with what it printed.</summary>
Public Class LicenseStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    ''' <summary>
    ''' Output is also the lock object that the output handler and Printed share, because lines
    ''' arrive on a thread other than the test's.
    ''' </summary>
    Public ReadOnly Output As New List(Of String)
    Private ReadOnly Lobj_Process As Process

    Public Sub New(ByVal port As Integer)
        Me.Port = port
        ' The executable path is quoted so spaces in the repository path survive. The port is the
        ' only argument, and standard output is redirected so it can be read.
        Lobj_Process = Process.Start(New ProcessStartInfo("mono", """" & GatewayHost.RepoFile("stubs/LicenseServer/bin/Debug/net48/LicenseServer.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' A null Data marks the end of the stream and is not stored.
        AddHandler Lobj_Process.OutputDataReceived, Sub(s, e)
                                                         SyncLock Output
                                                             If e.Data IsNot Nothing Then Output.Add(e.Data)
                                                         End SyncLock
                                                     End Sub
        ' The handler is attached before reading starts, so no early line is missed.
        Lobj_Process.BeginOutputReadLine()
        ' The constructor returns only after the process prints "listening", and fails after 20
        ' seconds if it never does.
        Assert.True(WaitUntil(Function() Printed("listening")))
    End Sub

    ''' <summary>
    ''' Matches any substring of any line printed so far.
    ''' </summary>
    Public Function Printed(ByVal text As String) As Boolean
        SyncLock Output
            Return Output.Any(Function(line) line.Contains(text))
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill ends the process at once, without any shutdown of its own.
        Lobj_Process.Kill()
    End Sub
End Class
