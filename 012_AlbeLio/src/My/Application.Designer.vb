Option Strict On
Option Explicit On

Namespace My

    ' The start of the program: the application framework shows the default instance of frmMain,
    ' the same object that LanguageInitialization.SetMenuTexts writes to.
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
            ' frmMain's constructor reads its tooltips from DISPLAYTEXT, so the table is filled first.
            Global.AlbeLio.LanguageInitialization.InitLanguage()
            Me.MainForm = Global.AlbeLio.My.MyProject.Forms.frmMain
        End Sub

    End Class

End Namespace
