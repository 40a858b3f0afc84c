' Esempio del client del servizio di aggiornamento: versione e hash di un file; uso: updateExample.exe [url]
Module updateExample
    Sub Main(ByVal args() As String)
        Dim url As String = If(args.Length > 0, args(0), "http://127.0.0.1:8083/ndWebServiceUpdate.asmx")
        Dim ws As New ndWebServiceUpdateSoapClient(New BasicHttpBinding, New EndpointAddress(url))
        Console.WriteLine("versione melaOffline: " & ws.ndGetVersion("melaOffline", Nothing))

        'nome file -> hash SHA1, serializzato con BinaryFormatter
        Dim lst = CType(New BinaryFormatter().Deserialize(New IO.MemoryStream(ws.ndGetFilesHash("melaOffline", Nothing))), Dictionary(Of String, Object))
        Dim primo = lst.First
        Console.WriteLine(lst.Count & " file, " & primo.Key & ": " & BitConverter.ToString(CType(primo.Value, Byte())))
        ws.Close()
    End Sub
End Module
