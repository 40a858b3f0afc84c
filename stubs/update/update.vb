' Stand-in for the updater update.exe: update.exe "<software>" "<path exe>" <newVersion> <pid>; attende la fine del programma e lo riavvia con ver<newVersion>
Module update
    Sub Main(ByVal args() As String)
        Try
            Dim p As Process = Process.GetProcessById(CInt(args(3)))
            While Not p.HasExited 'sotto Mono WaitForExit non attende un processo non figlio
                Threading.Thread.Sleep(200)
            End While
        Catch ex As ArgumentException
            'già terminato
        End Try
        Process.Start(New ProcessStartInfo(args(1), "ver" & args(2)) With {.WorkingDirectory = IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(1)))})
    End Sub
End Module
