Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The application part of MyType WindowsForms: its generated Sub Main runs this class, which
    ''' makes Form1 the main form.
    ''' </summary>
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
            ' Code page 932 from System.Text.Encoding.CodePages maps F040-F9FC to U+E000-U+E757.
            Global.System.Text.Encoding.RegisterProvider(Global.System.Text.CodePagesEncodingProvider.Instance)
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.UnicodeGaiji2MJCharacter_100.Form1
        End Sub
    End Class
End Namespace
