Option Strict On
Option Explicit On

Namespace My

    'NOTA: questo file è generato automaticamente; non modificarlo direttamente. Per apportare modifiche
    ' o se si verificano errori di compilazione in questo file, passare a Progettazione progetti
    ' (dalle proprietà del progetto o facendo doppio clic sul nodo My Project in Esplora soluzioni)
    ' e apportare le modifiche nella scheda Applicazione.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.melaOffline.frmMelaOffline
        End Sub
    End Class
End Namespace
