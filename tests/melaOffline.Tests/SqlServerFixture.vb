''' <summary>
''' The SQL Server stand-in started in-process on a free loopback port over a fresh temp folder
''' (MELA.db, MELA_DOC.db), shared by the classes of collection "SqlServer".
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Public ReadOnly ndFolder As String = IO.Path.Combine(IO.Path.GetTempPath, "sqlServer_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly ndServer As sqlServer.clsSqlServer
    ''' <summary>
    ''' Database MELA as the program opens it (10 pooled connections).
    ''' </summary>
    Public ReadOnly ndDb As ns.clsDbSql

    Public Sub New()
        ndServer = New sqlServer.clsSqlServer(ndFolder, 0)
        ndServer.ndStart()
        ndDb = New ns.clsDbSql(ndIstanza, "MELA", "sa", "x", 10, 10)
    End Sub

    Public ReadOnly Property ndPort As Integer
        Get
            Return ndServer.ndPort
        End Get
    End Property

    ''' <summary>
    ''' Data Source for the connection string (cfg "istanza").
    ''' </summary>
    Public ReadOnly Property ndIstanza As String
        Get
            Return "127.0.0.1," & ndPort
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlClient.SqlConnection.ClearAllPools()
        ndServer.ndStop()
        IO.Directory.Delete(ndFolder, True)
    End Sub

End Class

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class
