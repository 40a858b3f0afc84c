' Stand-in for the update web service: avvio da riga di comando, wsUpdate.exe [port] [dataFolder]
Module Program
    Sub Main(ByVal args() As String)
        Using h As New clsWsUpdateHost(If(args.Length > 0, CInt(args(0)), 8083), If(args.Length > 1, args(1), Nothing))
            Console.WriteLine("wsUpdate in ascolto su " & h.Url)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
