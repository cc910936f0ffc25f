Option Strict On
Option Explicit On

Namespace My

    ' The start: the compiler's My template supplies the rest of MyApplication and its Main.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' No WindowsFormsSynchronizationContext on the window's thread: Mono's WCF client may post the end of a
            ' synchronous licence call there, while that thread waits in the call, so the call would wait out its timeout.
            Global.System.Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.drabeLia.Main_Frm
        End Sub
    End Class

End Namespace
