''' <summary>
''' Exercises clsDbSql against the SQL Server held by the shared SqlServerFixture. It covers the
''' query helpers with and without a connection or transaction, table and column metadata, schema
''' reading and the generated insert commands. xUnit hands every test the same fixture through the
''' SqlServer collection, so tables outlive the test that made them, and each test creates its own
''' (n4, n5, n5e, n6, n6b). After a CREATE, the metadata must be reloaded with
''' ndInfo.ndLoadTablesInfo before the table can be looked up by name.
''' </summary>
<Collection("SqlServer")>
Public Class DbSqlTests

    ''' <summary>
    ''' Borrowed from the fixture and never disposed here, since other tests of the collection use
    ''' the same instance.
    ''' </summary>
    Private _db As ns.clsDbSql

    Public Sub New(ByVal fx As SqlServerFixture)
        _db = fx.ndDb
    End Sub

    ''' <summary>
    ''' Creates a table with id bigint primary key, nome varchar(50), dataMod datetime and doc
    ''' varbinary(max), then reloads the metadata and returns the table's info. Without the reload
    ''' the lookup by name would throw, as it does for any unknown table.
    ''' </summary>
    Private Function ndCrea(ByVal nome As String) As ns.clsDbSql.clsInfoTableSql
        _db.ndExeNonQuery("CREATE TABLE [dbo].[" & nome & "]([id] [bigint] NOT NULL, [nome] [varchar](50) NULL, [dataMod] [datetime] NULL, [doc] [varbinary](max) NULL, " &
                          "CONSTRAINT [PK_" & nome & "] PRIMARY KEY CLUSTERED ([id] ASC)WITH (PAD_INDEX  = OFF) ON [PRIMARY]) ON [PRIMARY]")
        _db.ndInfo.ndLoadTablesInfo()
        Return _db(nome)
    End Function

    <Fact>
    Public Sub N4_ndExe()
        ndCrea("n4")
        Assert.Equal(1, _db.ndExeNonQuery("insert into n4 (id, nome) values (1, 'a')"))
        Using cn = _db.ndOpenCn
            ' Inside the transaction the second row is visible, so the count is 2. After Rollback
            ' only the row inserted outside it remains, and passing Nothing as the transaction
            ' behaves as having none.
            Dim t = cn.BeginTransaction
            Assert.Equal(1, _db.ndExeNonQuery("insert into n4 (id, nome) values (2, 'b')", t))
            Assert.Equal(2, _db.ndExeScalar("select count(*) from n4", t))
            Assert.Equal("b", _db.ndExeDR("select nome from n4 where id = 2", t)("nome"))
            Assert.Equal(2, _db.ndExeDT("select * from n4", t).Rows.Count)
            t.Rollback()
        End Using
        Assert.Equal(1, _db.ndExeScalar("select count(*) from n4", Nothing))
        Assert.Equal(1, _db.ndExeDT("select * from n4", Nothing).Rows.Count)
        Assert.Equal("a", _db.ndExeDR("select nome from n4", Nothing)("nome"))
        ' No matching row gives Nothing rather than an empty row.
        Assert.Null(_db.ndExeDR("select * from n4 where id = 99"))
        ' a command without connection gets one for the call only
        Dim cmd As New SqlClient.SqlCommand("update n4 set dataMod = @d")
        ' VB date literals are month/day, so this is 2 January, and the same value must come back
        ' from the datetime column through scalar and reader.
        cmd.Parameters.Add("@d", SqlDbType.DateTime).Value = #1/2/2024 3:04:05 AM#
        Assert.Equal(1, _db.ndExeNonQuery(cmd))
        ' The helper detaches the connection it lent, which lets the same command object be reused
        ' by the later calls.
        Assert.Null(cmd.Connection)
        cmd.CommandText = "select dataMod from n4"
        Assert.Equal(#1/2/2024 3:04:05 AM#, _db.ndExeScalar(cmd))
        Assert.Equal(1, _db.ndExeDT(cmd).Rows.Count)
        Assert.Equal(#1/2/2024 3:04:05 AM#, _db.ndExeDR(cmd)(0))
        ' the same parameters serve a second call
        Dim par = {New SqlClient.SqlParameter("@id", 1L)}
        ' ndExeReader appends each row as an Object() to ris. Each id = 1 query gives one row, the
        ' unfiltered select one more and cmd's select dataMod one more, so 4 in all. ris(1) comes
        ' from the second call and holds the bigint id as Long.
        Dim ris As New List(Of Object())
        ' A SqlParameter can belong to only one SqlParameterCollection at a time, so the second
        ' call with the same array passes only if the first command released them.
        _db.ndExeReader(ris, "select id, nome from n4 where id = @id", par)
        _db.ndExeReader(ris, "select id, nome from n4 where id = @id", par)
        _db.ndExeReader(ris, "select id from n4")
        _db.ndExeReader(ris, cmd)
        Assert.Equal(4, ris.Count)
        Assert.Equal({1L, "a"}, ris(1))
    End Sub

    <Fact>
    Public Sub N4_QueryErrata_SqlException()
        ' The provider error reaches the caller as SqlException, not wrapped.
        Assert.Throws(Of SqlClient.SqlException)(Function() _db.ndExeDT("select * from nonEsiste"))
    End Sub

    <Fact>
    Public Sub N5_ndInfo()
        ndCrea("n5")
        _db.ndExeNonQuery("CREATE VIEW [dbo].[v5] AS select id from n5")
        _db.ndInfo.ndLoadTablesInfo()
        ' Views are left out of ndTables even after a reload.
        Assert.DoesNotContain(_db.ndInfo.ndTables, Function(x) x.ndName = "v5")
        ' Table and column lookups ignore case (N5, NOME, ID).
        Dim t = _db("N5")
        ' Fields come sorted by column name, not in table order (id, nome, dataMod, doc).
        ' ndOrdinal keeps the 1-based table position, so nome is 2.
        Assert.Equal({"dataMod", "doc", "id", "nome"}, t.ndFields.Select(Function(f) f.ndColName))
        Dim nome = t("NOME")
        Assert.Equal(2, nome.ndOrdinal)
        Assert.Equal(50, nome.ndMaxLength)
        Assert.True(nome.ndNullable)
        Assert.Equal(SqlDbType.VarChar, nome.ndSqlDbType)
        Assert.False(t("id").ndNullable)
        Assert.Equal(SqlDbType.BigInt, t("id").ndSqlDbType)
        ' varbinary(max) reports a max length of -1.
        Assert.Equal(-1, t("doc").ndMaxLength)
        Assert.Equal(SqlDbType.VarBinary, t("doc").ndSqlDbType)
        Assert.Equal(SqlDbType.DateTime, t("dataMod").ndSqlDbType)
        Dim s = _db.ndGetSchema("select id, nome from n5")
        ' ndIsKey comes from the primary key seen through the query, and bigint maps to Long.
        Assert.True(s.ndLstInfoCol("ID").ndIsKey)
        Assert.False(s.ndLstInfoCol("nome").ndIsKey)
        Assert.Equal(GetType(Long), s.ndLstInfoCol("id").ndVBType)
    End Sub

    <Fact>
    Public Sub N5_Errori()
        _db.ndExeNonQuery("CREATE TABLE [dbo].[n5e]([id] [bigint] NOT NULL, [d2] [datetime2](7) NULL)")
        _db.ndInfo.ndLoadTablesInfo()
        Dim t = _db("n5e")
        ' datetime2 is not among the data types of a 9.0 server
        Assert.Throws(Of Exception)(Function() t("d2").ndSqlDbType)
        ' Assert.Throws checks the exact type, so these require a plain Exception, not a subclass.
        Assert.Throws(Of Exception)(Function() t("manca"))
        Assert.Throws(Of Exception)(Function() _db("mancante"))
    End Sub

    <Fact>
    Public Sub N5_GetSchemaRis_TogliNascoste()
        Dim dt As DataTable
        ' KeyInfo combined with SchemaOnly returns the column schema without running the query.
        Using cn = _db.ndOpenCn, rd = New SqlClient.SqlCommand("select 1 as a, 'x' as b", cn).ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
            dt = rd.GetSchemaTable
        End Using
        ' The schema table's columns are read-only, so IsHidden is unlocked before column a is
        ' marked hidden.
        dt.Columns("IsHidden").ReadOnly = False
        dt.Rows(0)("IsHidden") = True
        Dim s As New ns.clsDbSql.clsGetSchemaRis(dt)
        ' clsGetSchemaRis removes the hidden row from the DataTable it is given, besides leaving
        ' it out of ndLstInfoCol.
        Assert.Equal({"b"}, s.ndLstInfoCol.Keys)
        Assert.Equal(1, dt.Rows.Count)
    End Sub

    <Fact>
    Public Sub N6_CmdInsert()
        ndCrea("n6b")
        Dim t = ndCrea("n6")
        ' An empty result of n6 serves as a template: rows 1 to 3 are added with only the three
        ' selected columns, no doc.
        Dim dt = _db.ndExeDT("select id, nome, dataMod from n6")
        For i As Long = 1 To 3
            dt.Rows.Add(i, "r" & i, #1/1/2024#)
        Next
        Dim ins = t.ndGetCmdInsert("doc")
        ' Row 1 runs on its own connection, row 2 on the given connection and is kept, and row 3
        ' inside a transaction that is rolled back, so n6 ends with r1r2.
        ins.ndExeNonQuery(dt.Rows(0))
        Using cn = _db.ndOpenCn
            ins.ndExeNonQuery(cn, dt.Rows(1))
            Dim tr = cn.BeginTransaction
            ins.ndExeNonQuery(tr, dt.Rows(2))
            tr.Rollback()
        End Using
        Assert.Equal("r1r2", String.Join("", _db.ndExeDT("select nome from n6 order by id").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        ' each call without a connection opens its own
        Dim insB = t.ndGetCmdInsertToTable("n6b", "doc")
        insB.ndExeNonQuery(dt.Rows(2))
        insB.ndExeNonQuery(dt.Rows(0))
        Assert.Equal("r1r3", String.Join("", _db.ndExeDT("select nome from n6b order by id").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        ' a column of the row that the command excludes
        Dim dt2 = _db.ndExeDT("select * from n6")
        Assert.Throws(Of IndexOutOfRangeException)(Function() ins.ndExeNonQuery(dt2.Rows(0)))
    End Sub

End Class
