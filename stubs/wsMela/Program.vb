' Stand-in for the office's MELA web service: avvio da riga di comando, wsMela.exe [port] [dataFolder]
Module Program
    Sub Main(ByVal args() As String)
        Using h As New clsWsMelaHost(If(args.Length > 0, CInt(args(0)), 8082), If(args.Length > 1, args(1), Nothing))
            Console.WriteLine("wsMela in ascolto su " & h.Url)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
