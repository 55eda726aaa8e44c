Option Strict On
Option Explicit On


Namespace My

    'The start: the main form holds one PrivaTo control and sizes itself to it.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.System.Windows.Forms.Form With {.Text = "PrivaTo", .AutoSize = True,
                .AutoSizeMode = Global.System.Windows.Forms.AutoSizeMode.GrowAndShrink}
            Me.MainForm.Controls.Add(New Global.PrivaTo.PrivaTo)
        End Sub
    End Class
End Namespace
