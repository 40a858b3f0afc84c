' Stand-in for the office's MELA web service: WCF (ASMX-compatible SOAP) over its own SQLite data built from seed.sql

'XmlSerializerFormat su ogni operazione: Mono lo ignora se messo solo sull'interfaccia
<ServiceContract([Namespace]:="http://tempuri.org/")>
Public Interface IwsMela
    <OperationContract(Action:="http://tempuri.org/ndGetVersion"), XmlSerializerFormat> Function ndGetVersion(ByVal par() As Byte) As String
    <OperationContract(Action:="http://tempuri.org/ndGetFilesHash"), XmlSerializerFormat> Function ndGetFilesHash(ByVal par() As Byte) As Byte()
    <OperationContract(Action:="http://tempuri.org/ndGetFile"), XmlSerializerFormat> Function ndGetFile(ByVal nomefile As String, ByVal par() As Byte) As Byte()
    <OperationContract(Action:="http://tempuri.org/ndGetLstAziende"), XmlSerializerFormat> Function ndGetLstAziende(ByVal id_users As Long) As DataTable
    <OperationContract(Action:="http://tempuri.org/ndLockLstAziende"), XmlSerializerFormat> Function ndLockLstAziende(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long) As String
    <OperationContract(Action:="http://tempuri.org/ndGetCreateTableScript"), XmlSerializerFormat> Function ndGetCreateTableScript(ByVal tableName As String) As String()
    <OperationContract(Action:="http://tempuri.org/ndGetCreateViewsScript"), XmlSerializerFormat> Function ndGetCreateViewsScript() As String()
    <OperationContract(Action:="http://tempuri.org/ndGetTableData"), XmlSerializerFormat> Function ndGetTableData(ByVal tableName As String, ByVal query As String) As DataTable
    <OperationContract(Action:="http://tempuri.org/ndNewId"), XmlSerializerFormat> Function ndNewId(ByVal range As Long) As Long
    <OperationContract(Action:="http://tempuri.org/ndStartUpload"), XmlSerializerFormat> Function ndStartUpload() As Integer
    <OperationContract(Action:="http://tempuri.org/ndSendTableData"), XmlSerializerFormat> Function ndSendTableData(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As DataTable) As Boolean
    <OperationContract(Action:="http://tempuri.org/ndFinishUpload"), XmlSerializerFormat> Function ndFinishUpload(ByVal uploadCod As Integer) As Boolean
    <OperationContract(Action:="http://tempuri.org/ndGetTableUsers"), XmlSerializerFormat> Function ndGetTableUsers() As DataTable
End Interface

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class clsWsMela
    Implements IwsMela

    Friend cn As SqliteConnection
    Private pathServer As String
    Private lstUpload As New Dictionary(Of Integer, List(Of Object()))
    Private lastUpload As Integer = 0

    Public Sub New(ByVal pathDb As String, ByVal cartella As String)
        Dim nuovo As Boolean = Not IO.File.Exists(pathDb)
        pathServer = IO.Path.Combine(cartella, "server")
        cn = New SqliteConnection("Data Source=" & pathDb)
        cn.Open()
        If nuovo Then ndExe(IO.File.ReadAllText(IO.Path.Combine(cartella, "seed.sql")))
    End Sub

    'query con parametri @p0, @p1...
    Private Function ndCmd(ByVal sql As String, ByVal par() As Object) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, cn)
        For i As Integer = 0 To par.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, par(i))
        Next
        Return cmd
    End Function
    Private Function ndExe(ByVal sql As String, ByVal ParamArray par() As Object) As Integer
        SyncLock cn
            Return ndCmd(sql, par).ExecuteNonQuery
        End SyncLock
    End Function
    Private Function ndScalar(ByVal sql As String, ByVal ParamArray par() As Object) As Object
        SyncLock cn
            Return ndCmd(sql, par).ExecuteScalar
        End SyncLock
    End Function
    Private Function ndDT(ByVal sql As String, ByVal nome As String, ByVal ParamArray par() As Object) As DataTable
        Dim dt As New DataTable(nome)
        SyncLock cn
            Using da As New SqliteDataAdapter(ndCmd(sql, par))
                da.Fill(dt)
            End Using
        End SyncLock
        Return dt
    End Function

    Public Function ndGetVersion(ByVal par() As Byte) As String Implements IwsMela.ndGetVersion
        Return ndScalar("select valore from versione")
    End Function

    Public Function ndGetFilesHash(ByVal par() As Byte) As Byte() Implements IwsMela.ndGetFilesHash
        Return ndFilesHash(pathServer)
    End Function

    Public Function ndGetFile(ByVal nomefile As String, ByVal par() As Byte) As Byte() Implements IwsMela.ndGetFile
        Return ndReadFile(pathServer, nomefile)
    End Function

    Public Function ndGetTableUsers() As DataTable Implements IwsMela.ndGetTableUsers
        Return ndDT("select * from users", "users")
    End Function

    Public Function ndGetLstAziende(ByVal id_users As Long) As DataTable Implements IwsMela.ndGetLstAziende
        Return ndDT("select a.* from aziende a join users_aziende ua on ua.id_aziende=a.id where ua.id_users=@p0 order by a.id", "aziende", id_users)
    End Function

    Public Function ndLockLstAziende(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long) As String Implements IwsMela.ndLockLstAziende
        Dim ora As Date = Now
        SyncLock cn
            Using t As SqliteTransaction = cn.BeginTransaction
                For Each id_aziende As Long In lstIdAziende
                    If ndScalar("select count(*) from aziendeOffLine where id_Aziende=@p0", id_aziende) > 0 Then Return "" 'già bloccata: rollback
                    ndExe("insert into aziendeOffLine select ifnull(max(id),0)+1, @p0, @p1, @p2, @p3 from aziendeOffLine", id_aziende, id_users, ora, pcDownload)
                Next
                t.Commit()
            End Using
        End SyncLock
        Return ora.ToString("yyyyMMddHHmmss")
    End Function

    Public Function ndGetCreateTableScript(ByVal tableName As String) As String() Implements IwsMela.ndGetCreateTableScript
        Dim lstCol As New List(Of String)
        Dim pk As String = ""
        For Each dr As DataRow In ndDT("pragma table_info([" & tableName & "])", "").Rows
            Dim tipo As String = System.Text.RegularExpressions.Regex.Replace(dr("type").ToString.ToLower.Replace("(-1)", "(max)"), "^(\w+)", "[$1]")
            lstCol.Add("[" & dr("name") & "] " & tipo & If(dr("notnull") = 1, " NOT NULL", " NULL"))
            If dr("pk") > 0 Then pk = ", CONSTRAINT [PK_" & tableName & "] PRIMARY KEY CLUSTERED ([" & dr("name") & "] ASC)WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
        Next
        If lstCol.Count = 0 Then Throw New Exception("tabella " & tableName & " inesistente")
        Return {"SET ANSI_NULLS ON", "SET QUOTED_IDENTIFIER ON", "CREATE TABLE [dbo].[" & tableName & "](" & String.Join(", ", lstCol) & pk & ") ON [PRIMARY]"}
    End Function

    Public Function ndGetCreateViewsScript() As String() Implements IwsMela.ndGetCreateViewsScript
        'dalla più recente: le viste dipendenti vengono prima
        Dim lst As New List(Of String)
        For Each dr As DataRow In ndDT("select name, sql from sqlite_master where type='view' order by rowid desc", "").Rows
            lst.Add(dr("name"))
            lst.Add(dr("sql"))
        Next
        Return lst.ToArray
    End Function

    Public Function ndGetTableData(ByVal tableName As String, ByVal query As String) As DataTable Implements IwsMela.ndGetTableData
        If query = "" Then query = "select * from " & tableName
        ' Queries run on SQLite, not SQL Server, and only the MELA_DOC.dbo._doc prefix is
        ' rewritten to the local _doc table, so other T-SQL-only syntax in query, such as TOP or
        ' other dbo-qualified names, fails here where SQL Server would accept it.
        query = System.Text.RegularExpressions.Regex.Replace(query, "MELA_DOC\.dbo\._doc", "_doc", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return ndDT(query, tableName)
    End Function

    Public Function ndNewId(ByVal range As Long) As Long Implements IwsMela.ndNewId
        SyncLock cn
            ndNewId = ndScalar("select id from _id")
            ndExe("update _id set id=id+@p0", range)
        End SyncLock
    End Function

    Public Function ndStartUpload() As Integer Implements IwsMela.ndStartUpload
        SyncLock lstUpload
            lastUpload += 1
            lstUpload.Add(lastUpload, New List(Of Object()))
            Return lastUpload
        End SyncLock
    End Function

    Public Function ndSendTableData(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As DataTable) As Boolean Implements IwsMela.ndSendTableData
        SyncLock lstUpload
            lstUpload(uploadCod).Add({dbName, tableName, dt})
        End SyncLock
        Return True
    End Function

    Public Function ndFinishUpload(ByVal uploadCod As Integer) As Boolean Implements IwsMela.ndFinishUpload
        SyncLock lstUpload
            If Not lstUpload.ContainsKey(uploadCod) Then Return False
            SyncLock cn
                Using t As SqliteTransaction = cn.BeginTransaction
                    For Each up As Object() In lstUpload(uploadCod)
                        Dim dt As DataTable = up(2)
                        For Each dr As DataRow In dt.Rows
                            If String.Equals(up(1), "aziendeOffLine", StringComparison.OrdinalIgnoreCase) Then
                                'sblocca l'azienda
                                ndExe("delete from aziendeOffLine where id_Aziende=@p0 and id_Users=@p1", dr("id_Aziende"), dr("id_Users"))
                            Else
                                Dim lstCol = (From c As DataColumn In dt.Columns Select "[" & c.ColumnName & "]").ToArray
                                Dim lstPar = (From i In Enumerable.Range(0, lstCol.Length) Select "@p" & i).ToArray
                                Dim tabella As String = If(String.Equals(up(0), "MELA_DOC", StringComparison.OrdinalIgnoreCase), "_doc", up(1))
                                ndExe("insert or replace into [" & tabella & "] (" & String.Join(",", lstCol) & ") values (" & String.Join(",", lstPar) & ")", dr.ItemArray)
                            End If
                        Next
                    Next
                    t.Commit()
                End Using
            End SyncLock
            lstUpload.Remove(uploadCod)
        End SyncLock
        Return True
    End Function
End Class

''' <summary>
''' Avvia il servizio su http://127.0.0.1:port/offline.asmx; dataFolder = cartella del file SQLite (creato da seed.sql se manca)
''' </summary>
Public Class clsWsMelaHost
    Implements IDisposable
    Private host As ServiceHost
    Private ws As clsWsMela
    Public ReadOnly Url As String

    Public Sub New(ByVal port As Integer, Optional ByVal dataFolder As String = Nothing)
        Dim cartella As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wsMelaData")
        If dataFolder = "" Then dataFolder = cartella
        IO.Directory.CreateDirectory(dataFolder)
        Url = "http://127.0.0.1:" & port & "/offline.asmx"
        ws = New clsWsMela(IO.Path.Combine(dataFolder, "mela.db"), cartella)
        host = ndApri(ws, GetType(IwsMela), Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
        ws.cn.Close()
    End Sub
End Class
