Option Strict On
Option Explicit On

Namespace My
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Payables.PayablesPrintForm
            ' Under Mono the message loop does not end when the main form closes inside the
            ' print-range dialog's loop (F1): the process ends once the loop is idle again.
            AddHandler Me.MainForm.FormClosed, Sub() AddHandler Global.System.Windows.Forms.Application.Idle, Sub() Global.System.Environment.Exit(0)
        End Sub
    End Class
End Namespace
