' Stand-in for the local SQL Server: start with  sqlServer.exe <dataFolder> [port]
Module modMain

    Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("uso: sqlServer.exe <cartellaDati> [porta]")
            Environment.Exit(1)
        End If
        Dim srv As New clsSqlServer(args(0), If(args.Length > 1, CInt(args(1)), 14330))
        srv.ndStart()
        Console.WriteLine("sqlServer in ascolto su 127.0.0.1," & srv.ndPort)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
