Partial Public Module ndDb

    Partial Public MustInherit Class clsDb(Of T1 As Common.DbConnection, T2 As Common.DbTransaction, T3 As Common.DbCommand, T4 As Common.DbParameter)

        Partial Public MustInherit Class clsInfo
            ''' <summary>
            ''' tipi di dato del provider (TypeName, DataType, ProviderDbType)
            ''' </summary>
            Public Sub ndLoadDataTypesInfo() Implements iDb(Of T1, T2, T3, T4).iInfo.ndLoadDataTypesInfo
                ' The connection is opened only for GetSchema and is closed before the rows are
                ' read; an empty DataTypes table gives a zero-length array, since its upper bound
                ' is -1.
                Dim dt As DataTable
                Using cn = ndDb.ndOpenCn
                    dt = cn.GetSchema("DataTypes")
                End Using
                Dim dataTypes(dt.Rows.Count - 1) As clsInfoDataType
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)
                    dataTypes(i) = New clsInfoDataType(CStr(dr("TypeName")), CStr(dr("DataType")), CInt(dr("ProviderDbType")))
                Next
                ' Assigned only after every row has converted, so a row with a DBNull TypeName,
                ' DataType or ProviderDbType throws and leaves the previous _dataTypes in place.
                _dataTypes = dataTypes
            End Sub
        End Class

#Region " ndExe "

        ''' <summary>
        ''' esegue f sulla connessione del comando, o su una aperta per l'occasione
        ''' </summary>
        Private Function ndExe(Of R)(ByVal cmd As T3, ByVal f As Func(Of Common.DbCommand, R)) As R
            ' A command that already has a connection runs on it unchanged: that connection is
            ' neither opened nor closed here, so its state and any transaction stay with the
            ' caller.
            If Not IsNothing(cmd.Connection) Then Return f(cmd)
            Using cn = ndOpenCn()
                ' Otherwise a fresh connection is lent for this call; Finally detaches it before
                ' Using disposes it, even when f throws, so the command leaves as it came and can
                ' be run again.
                cmd.Connection = cn
                Try
                    Return f(cmd)
                Finally
                    cmd.Connection = Nothing
                End Try
            End Using
        End Function

        ''' <summary>
        ''' esegue f sulla query, con una connessione aperta per l'occasione
        ''' </summary>
        Private Function ndExe(Of R)(ByVal qry As String, ByVal f As Func(Of Common.DbCommand, R)) As R
            Using cn = ndOpenCn()
                ' f runs inside the Using, so the table, row or value is fully produced before the
                ' connection closes.
                Return f(_DbCommand.ndNewCmd(cn, qry))
            End Using
        End Function

        ''' <summary>
        ''' The two overloads of each public method differ only in their source: query text runs on
        ''' a fresh connection, and a T3 command follows the connection rules above. The work itself
        ''' is done by the matching _DbCommand extension.
        ''' </summary>
        Public Function ndExeDR(ByVal qry As String) As DataRow Implements iDb(Of T1, T2, T3, T4).ndExeDR
            Return ndExe(qry, AddressOf _DbCommand.ndExeDR)
        End Function

        Public Function ndExeDR(ByVal cmd As T3) As DataRow Implements iDb(Of T1, T2, T3, T4).ndExeDR
            Return ndExe(cmd, AddressOf _DbCommand.ndExeDR)
        End Function

        Public Function ndExeDT(ByVal qry As String) As DataTable Implements iDb(Of T1, T2, T3, T4).ndExeDT
            Return ndExe(qry, AddressOf _DbCommand.ndExeDT)
        End Function

        Public Function ndExeDT(ByVal cmd As T3) As DataTable Implements iDb(Of T1, T2, T3, T4).ndExeDT
            Return ndExe(cmd, AddressOf _DbCommand.ndExeDT)
        End Function

        Public Function ndExeNonQuery(ByVal qry As String) As Integer Implements iDb(Of T1, T2, T3, T4).ndExeNonQuery
            Return ndExe(qry, AddressOf _DbCommand.ndExeNonQuery)
        End Function

        Public Function ndExeNonQuery(ByVal cmd As T3) As Integer Implements iDb(Of T1, T2, T3, T4).ndExeNonQuery
            Return ndExe(cmd, AddressOf _DbCommand.ndExeNonQuery)
        End Function

        Public Function ndExeScalar(ByVal qry As String) As Object Implements iDb(Of T1, T2, T3, T4).ndExeScalar
            Return ndExe(qry, AddressOf _DbCommand.ndExeScalar)
        End Function

        Public Function ndExeScalar(ByVal cmd As T3) As Object Implements iDb(Of T1, T2, T3, T4).ndExeScalar
            Return ndExe(cmd, AddressOf _DbCommand.ndExeScalar)
        End Function

        Public Sub ndExeReader(ByVal ris As List(Of Object()), ByVal sql As String, ByVal par() As T4) Implements iDb(Of T1, T2, T3, T4).ndExeReader
            Using cn = ndOpenCn()
                Dim cmd As Common.DbCommand = _DbCommand.ndNewCmd(cn, sql)
                If Not IsNothing(par) Then cmd.Parameters.AddRange(par)
                ndRead(ris, cmd)
                ' i parametri restano riusabili in un altro comando
                cmd.Parameters.Clear()
            End Using
        End Sub

        Public Sub ndExeReader(ByVal ris As List(Of Object()), ByVal cmd As T3) Implements iDb(Of T1, T2, T3, T4).ndExeReader
            ' The lambda adapts ndRead to Func(Of DbCommand, Integer); the count it returns is
            ' dropped, and the rows come back only through ris.
            ndExe(cmd, Function(c) ndRead(ris, c))
        End Sub

        ''' <summary>
        ''' aggiunge a ris un Object() per riga
        ''' </summary>
        Private Shared Function ndRead(ByVal ris As List(Of Object()), ByVal cmd As Common.DbCommand) As Integer
            ' Rows are appended, not replaced, so the count is the list's total: 5 entries already
            ' in ris plus 3 rows read returns 8.
            Using rd = cmd.ExecuteReader
                While rd.Read
                    ' A new array is created for each row, sized to FieldCount, because the list
                    ' keeps a reference to each array that GetValues fills.
                    Dim row(rd.FieldCount - 1) As Object
                    rd.GetValues(row)
                    ris.Add(row)
                End While
            End Using
            Return ris.Count
        End Function

        Public Function ndGetSchema(ByVal sql As String) As iDb(Of T1, T2, T3, T4).iGetSchemaRis Implements iDb(Of T1, T2, T3, T4).ndGetSchema
            ' SchemaOnly returns column metadata without producing rows, and KeyInfo adds key
            ' details. The schema table is read while the reader and connection are still open,
            ' and Using disposes the reader first.
            Using cn = ndOpenCn(), rd = _DbCommand.ndNewCmd(cn, sql).ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                Return New clsGetSchemaRis(rd.GetSchemaTable)
            End Using
        End Function

#End Region

    End Class

End Module
