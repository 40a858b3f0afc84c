' Stand-in helper shared by the wsMela and wsUpdate stand-ins: host WCF e file di una cartella
Friend Module ndStubHost
    Function ndApri(ByVal servizio As Object, ByVal contratto As Type, ByVal url As String) As ServiceHost
        Dim host As New ServiceHost(servizio, New Uri(url))
        host.AddServiceEndpoint(contratto, New BasicHttpBinding With {.HostNameComparisonMode = HostNameComparisonMode.Exact, .MaxReceivedMessageSize = Integer.MaxValue, .MaxBufferSize = Integer.MaxValue, .ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max}, "")
        'Open su un altro thread: Mono lascia un TransactionScope completato (Transaction.Current) sul thread che apre
        Dim errore As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              host.Open()
                                          Catch ex As Exception
                                              errore = ex
                                          End Try
                                      End Sub)
        t.Start()
        t.Join()
        If errore IsNot Nothing Then Throw errore
        Return host
    End Function

    'nome relativo -> SHA1, serializzato con BinaryFormatter
    Function ndFilesHash(ByVal cartella As String) As Byte()
        cartella = IO.Path.GetFullPath(cartella)
        Dim lst As New Dictionary(Of String, Object)
        For Each f As String In IO.Directory.GetFiles(cartella, "*", IO.SearchOption.AllDirectories)
            lst.Add(f.Substring(cartella.Length + 1), System.Security.Cryptography.SHA1.Create.ComputeHash(IO.File.ReadAllBytes(f)))
        Next
        Dim ms As New IO.MemoryStream
        Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(ms, lst)
        Return ms.ToArray
    End Function

    'solo file dentro la cartella
    Function ndReadFile(ByVal cartella As String, ByVal nomefile As String) As Byte()
        cartella = IO.Path.GetFullPath(cartella)
        Dim f As String = IO.Path.GetFullPath(IO.Path.Combine(cartella, nomefile))
        If Not f.StartsWith(cartella & IO.Path.DirectorySeparatorChar) Then Throw New Exception("file fuori dalla cartella")
        Return IO.File.ReadAllBytes(f)
    End Function
End Module
