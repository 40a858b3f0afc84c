' Test U1-U4: client del servizio di aggiornamento contro lo stand-in wsUpdate avviato nel processo, su una copia dei suoi dati
Imports update.ndWebServiceUpdate
Public Class UpdateClientTests
    Implements IDisposable
    Private host As wsUpdate.clsWsUpdateHost
    Private ws As ndWebServiceUpdateSoapClient
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own copy of the data
    ''' and the version bump in U1 cannot leak into the other tests.
    ''' </summary>
    Private dati As String = IO.Path.Combine(IO.Path.GetTempPath, "wsUpdate" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Dim src As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wsUpdateData")
        For Each f As String In IO.Directory.GetFiles(src, "*", IO.SearchOption.AllDirectories)
            ' The part of f after src begins with a separator, so appending it to dati rebuilds
            ' the same subfolder layout: src\a\b.txt becomes dati\a\b.txt.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(dati & f.Substring(src.Length)))
            IO.File.Copy(f, dati & f.Substring(src.Length))
        Next
        ' Binding to port 0 lets the OS pick a free loopback port, which is released and then
        ' given to the host.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        host = New wsUpdate.clsWsUpdateHost(port, dati)
        ws = New ndWebServiceUpdateSoapClient(New ServiceModel.BasicHttpBinding, New ServiceModel.EndpointAddress(host.Url))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Abort tears the channel down without the graceful close handshake, so Dispose does not
        ' throw on a faulted channel.
        ws.Abort()
        host.Dispose()
        IO.Directory.Delete(dati, True)
    End Sub

    <Fact>
    Public Sub U1_Versione()
        Assert.True(ws.ndConnetti)
        Dim v As Integer = ws.ndGetVersion("melaOffline", Nothing)
        Assert.Equal(1, v)
        ' ndSetNewVersion returns the incremented number, here 2, and the next read shows the
        ' change was kept.
        Assert.Equal(v + 1, ws.ndSetNewVersion("melaOffline", Nothing))
        Assert.Equal(v + 1, ws.ndGetVersion("melaOffline", Nothing))
    End Sub

    <Fact>
    Public Sub U2_Updater()
        Dim d() As Byte = ws.ndGetUpdateFile("melaOffline", Nothing)
        Assert.NotEmpty(d)
        Assert.Equal(ns._byteArray.ndHashSHA1(d), ws.ndGetUpdateHash("melaOffline", Nothing))
    End Sub

    <Fact>
    Public Sub U3_File()
        ' Each key is passed back to ndGetFile, and the SHA1 of the returned bytes must equal the
        ' stored hash.
        Dim lst = CType(ns._byteArray.ndDeserialize(ws.ndGetFilesHash("melaOffline", Nothing)), Dictionary(Of String, Object))
        Assert.NotEmpty(lst)
        For Each k As String In lst.Keys
            Assert.Equal(CType(lst(k), Byte()), ns._byteArray.ndHashSHA1(ws.ndGetFile("melaOffline", k, Nothing)))
        Next
    End Sub

    <Fact>
    Public Sub U4_Licenza()
        Assert.Null(ws.ndGetLicenza("melaOffline", Nothing))
    End Sub
End Class
