''' <summary>
''' Wraps ADO.NET commands in extension methods: ndNewCmd binds query text to a connection and an
''' optional transaction, and the DbCommand extensions run it as a non-query, a scalar, a DataTable
''' or its first DataRow. The second module lets a transaction run query text directly. It builds
''' each command on the transaction's own connection and hands it to the matching DbCommand method.
''' Nothing here opens, closes or disposes connections or commands, so the caller must do that.
''' </summary>
Public Module _DbCommand

    ''' <summary>
    ''' comando sulla connessione (e transazione) data
    ''' </summary>
    Friend Function ndNewCmd(ByVal cn As Common.DbConnection, ByVal qry As String, Optional ByVal t As Common.DbTransaction = Nothing) As Common.DbCommand
        ndNewCmd = cn.CreateCommand
        ndNewCmd.CommandText = qry
        ndNewCmd.Transaction = t
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeNonQuery(ByVal cmd As Common.DbCommand) As Integer
        Return cmd.ExecuteNonQuery
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeScalar(ByVal cmd As Common.DbCommand) As Object
        Return cmd.ExecuteScalar
    End Function

    ''' <summary>
    ''' riempie come il DataAdapter del provider, quindi colonne modificabili
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeDT(ByVal cmd As Common.DbCommand) As DataTable
        ' The adapter comes from the factory of the command's own connection, so the table is
        ' filled exactly as that provider's adapter fills it.
        Dim da As Common.DbDataAdapter = Common.DbProviderFactories.GetFactory(cmd.Connection).CreateDataAdapter
        da.SelectCommand = cmd
        ndExeDT = New DataTable
        da.Fill(ndExeDT)
    End Function

    ''' <summary>
    ''' prima riga, Nothing se non ce ne sono
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeDR(ByVal cmd As Common.DbCommand) As DataRow
        Dim dt As DataTable = ndExeDT(cmd)
        ' An empty result gives Nothing instead of throwing; any rows after the first are still
        ' fetched and then dropped.
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

End Module

Public Module _DbTransaction

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeNonQuery(ByVal t As Common.DbTransaction, ByVal qry As String) As Integer
        ' Qualified with the module name because this module declares overloads with the same
        ' names.
        Return _DbCommand.ndExeNonQuery(ndNewCmd(t.Connection, qry, t))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeScalar(ByVal t As Common.DbTransaction, ByVal qry As String) As Object
        Return _DbCommand.ndExeScalar(ndNewCmd(t.Connection, qry, t))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeDT(ByVal t As Common.DbTransaction, ByVal qry As String) As DataTable
        Return _DbCommand.ndExeDT(ndNewCmd(t.Connection, qry, t))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ndExeDR(ByVal t As Common.DbTransaction, ByVal qry As String) As DataRow
        Return _DbCommand.ndExeDR(ndNewCmd(t.Connection, qry, t))
    End Function

End Module
