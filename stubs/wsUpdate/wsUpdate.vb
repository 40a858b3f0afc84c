' Stand-in for the update web service (ndWebServiceUpdate.asmx): versioni, updater e file dei software da stubs/wsUpdate/data
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class clsWsUpdate
    Implements ndWebServiceUpdateSoap
    Private cartella As String

    Public Sub New(ByVal cartella As String)
        Me.cartella = cartella
    End Sub

    'versions.txt: software=versione
    Private Function ndVersioni() As Dictionary(Of String, Integer)
        Return IO.File.ReadAllLines(IO.Path.Combine(cartella, "versions.txt")).Where(Function(r) r.Contains("=")).ToDictionary(Function(r) r.Split("=")(0), Function(r) CInt(r.Split("=")(1)))
    End Function

    Public Function ndConnetti() As Boolean Implements ndWebServiceUpdateSoap.ndConnetti
        Return True
    End Function

    Public Function ndGetLicenza(ByVal request As ndGetLicenzaRequest) As ndGetLicenzaResponse Implements ndWebServiceUpdateSoap.ndGetLicenza
        Return New ndGetLicenzaResponse(New ndGetLicenzaResponseBody(Nothing)) 'nessuna licenza
    End Function

    Public Function ndGetVersion(ByVal request As ndGetVersionRequest) As ndGetVersionResponse Implements ndWebServiceUpdateSoap.ndGetVersion
        Return New ndGetVersionResponse(New ndGetVersionResponseBody(ndVersioni()(request.Body.software)))
    End Function

    Public Function ndSetNewVersion(ByVal request As ndSetNewVersionRequest) As ndSetNewVersionResponse Implements ndWebServiceUpdateSoap.ndSetNewVersion
        SyncLock Me
            Dim lst = ndVersioni()
            lst(request.Body.software) += 1
            IO.File.WriteAllLines(IO.Path.Combine(cartella, "versions.txt"), lst.Select(Function(v) v.Key & "=" & v.Value))
            Return New ndSetNewVersionResponse(New ndSetNewVersionResponseBody(lst(request.Body.software)))
        End SyncLock
    End Function

    Public Function ndGetUpdateHash(ByVal request As ndGetUpdateHashRequest) As ndGetUpdateHashResponse Implements ndWebServiceUpdateSoap.ndGetUpdateHash
        Return New ndGetUpdateHashResponse(New ndGetUpdateHashResponseBody(System.Security.Cryptography.SHA1.Create.ComputeHash(ndReadFile(cartella, "update.bin"))))
    End Function

    Public Function ndGetUpdateFile(ByVal request As ndGetUpdateFileRequest) As ndGetUpdateFileResponse Implements ndWebServiceUpdateSoap.ndGetUpdateFile
        Return New ndGetUpdateFileResponse(New ndGetUpdateFileResponseBody(ndReadFile(cartella, "update.bin")))
    End Function

    Public Function ndGetFilesHash(ByVal request As ndGetFilesHashRequest) As ndGetFilesHashResponse Implements ndWebServiceUpdateSoap.ndGetFilesHash
        Return New ndGetFilesHashResponse(New ndGetFilesHashResponseBody(ndFilesHash(IO.Path.Combine(cartella, request.Body.software))))
    End Function

    Public Function ndGetFile(ByVal request As ndGetFileRequest) As ndGetFileResponse Implements ndWebServiceUpdateSoap.ndGetFile
        Return New ndGetFileResponse(New ndGetFileResponseBody(ndReadFile(IO.Path.Combine(cartella, request.Body.software), request.Body.nomefile)))
    End Function
End Class

''' <summary>
''' Avvia il servizio su http://127.0.0.1:port/ndWebServiceUpdate.asmx; dataFolder = cartella dei dati (versions.txt, update.bin, cartella per software)
''' </summary>
Public Class clsWsUpdateHost
    Implements IDisposable
    Private host As ServiceHost
    Public ReadOnly Url As String

    Public Sub New(ByVal port As Integer, Optional ByVal dataFolder As String = Nothing)
        If dataFolder = "" Then dataFolder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wsUpdateData")
        Url = "http://127.0.0.1:" & port & "/ndWebServiceUpdate.asmx"
        host = ndApri(New clsWsUpdate(dataFolder), GetType(ndWebServiceUpdateSoap), Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
    End Sub
End Class
