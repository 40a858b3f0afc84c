' Stand-in for the local SQL Server: TDS listener on 127.0.0.1, one thread per connection
Public Class clsSqlServer

    Private _folder As String
    Private _port As Integer
    Private _lis As TcpListener
    Private _conns As New List(Of TcpClient)

    ''' <summary>
    ''' Port 0 takes a free port, read it back from ndPort after ndStart.
    ''' </summary>
    Public Sub New(ByVal folder As String, ByVal port As Integer)
        _folder = folder
        _port = port
    End Sub

    Public ReadOnly Property ndPort As Integer
        Get
            Return _port
        End Get
    End Property

    Public Sub ndStart()
        clsSqlite.ndInitFolder(_folder)
        _lis = New TcpListener(IPAddress.Loopback, _port)
        _lis.Start()
        _port = CType(_lis.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf ndAccept)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub ndAccept()
        Try
            Do
                Dim cl = _lis.AcceptTcpClient()
                SyncLock _conns
                    _conns.Add(cl)
                End SyncLock
                Dim t As New Thread(AddressOf New clsTdsConn(cl, _folder).ndRun)
                t.IsBackground = True
                t.Start()
            Loop
        Catch ex As Exception
            ' listener stopped
        End Try
    End Sub

    Public Sub ndStop()
        _lis.Stop()
        SyncLock _conns
            For Each cl In _conns
                cl.Close()
            Next
            _conns.Clear()
        End SyncLock
    End Sub

End Class
