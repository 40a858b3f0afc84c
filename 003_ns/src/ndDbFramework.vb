' Provides a provider-independent layer over ADO.NET that exposes a database's table and column
' metadata and runs queries. The generic base class clsDb is typed by its connection, transaction,
' command and parameter classes, and SQL Server and Access each supply a concrete subclass. The
' metadata loads lazily in steps: the first read of ndTables calls ndLoadTablesInfo, and the first
' read of a table's ndFields calls ndLoadFieldsInfo for that table. Each step opens its own
' connection through ndOpenCn, calls GetSchema, and disposes the connection before building the
' objects. Field loaders store their arrays straight into the _fields of the table objects found
' through ndTable, so every table object is shared and cached for the life of its info object. The
' SQL Server side adds a parameterized INSERT builder, typed through ndDataTypes, and a
' management-objects helper that scripts tables and views.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Text
Imports System.ComponentModel

Partial Public Module ndDb

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Partial Public MustInherit Class clsDb(Of T1 As DbConnection, T2 As DbTransaction, T3 As DbCommand, T4 As DbParameter)
        Implements iDb(Of T1, T2, T3, T4)

        ''' <summary>
        ''' Assigned by each concrete subclass constructor (clsDbSql, clsDbMdb) to its
        ''' provider-specific info object. ndInfo and ndItem read it without a check, so it must be
        ''' set before any metadata is requested.
        ''' </summary>
        Protected _info As iDb(Of T1, T2, T3, T4).iInfo

        Public ReadOnly Property ndInfo() As iDb(Of T1, T2, T3, T4).iInfo Implements iDb(Of T1, T2, T3, T4).ndInfo
            Get
                Return _info
            End Get
        End Property

        ''' <summary>
        ''' Default property, so db("Clienti") yields that table's metadata. It delegates to
        ''' ndInfo.ndTable, which loads the table list on first use and throws when no table has
        ''' that name.
        ''' </summary>
        Default Public ReadOnly Property ndItem(ByVal tableName As String) As iDb(Of T1, T2, T3, T4).iInfoTable Implements iDb(Of T1, T2, T3, T4).ndItem
            Get
                Return ndInfo.ndTable(tableName)
            End Get
        End Property

#Region " Info "

        ''' <summary>
        ''' Immutable description of one provider data type. clsInfoFieldSql.ndSqlDbType matches
        ''' ndName against a column's DATA_TYPE text and casts ndProviderDbType to SqlDbType.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoDataType
            Implements iDb(Of T1, T2, T3, T4).iInfoDataType

            Private _name As String
            Private _dataType As String
            Private _providerDbType As Integer

            Public Sub New(ByVal name As String, ByVal dataType As String, ByVal providerDbType As Integer)
                _name = name
                _dataType = dataType
                _providerDbType = providerDbType
            End Sub

            Public ReadOnly Property ndDataType As String Implements iDb(Of T1, T2, T3, T4).iInfoDataType.ndDataType
                Get
                    Return _dataType
                End Get
            End Property

            Public ReadOnly Property ndName As String Implements iDb(Of T1, T2, T3, T4).iInfoDataType.ndName
                Get
                    Return _name
                End Get
            End Property

            Public ReadOnly Property ndProviderDbType As Integer Implements iDb(Of T1, T2, T3, T4).iInfoDataType.ndProviderDbType
                Get
                    Return _providerDbType
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Metadata for one table. Its field array is not filled here but by the info class's
        ''' ndLoadFieldsInfo, which writes _fields directly; that is why the field is Protected
        ''' Friend.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoTable
            Implements iDb(Of T1, T2, T3, T4).iInfoTable

            Private _name As String
            Private _db As iDb(Of T1, T2, T3, T4)
            ''' <summary>
            ''' Nothing until a field load that covers this table has run. Loaders assign an array
            ''' of the provider subclass (for example clsInfoFieldSql()), which is what lets the
            ''' derived ndFields casts succeed through array covariance.
            ''' </summary>
            Protected Friend _fields() As clsInfoField

            ''' <summary>
            ''' Protected, so only the derived table classes create instances, each passing the db
            ''' it belongs to.
            ''' </summary>
            Protected Sub New(ByVal name As String, ByVal db As iDb(Of T1, T2, T3, T4))
                _name = name
                _db = db
            End Sub

            Public ReadOnly Property ndDb() As iDb(Of T1, T2, T3, T4) Implements iDb(Of T1, T2, T3, T4).iInfoTable.ndDb
                Get
                    Return _db
                End Get
            End Property

            Public ReadOnly Property ndName As String Implements iDb(Of T1, T2, T3, T4).iInfoTable.ndName
                Get
                    Return _name
                End Get
            End Property

            ''' <summary>
            ''' Lazy load scoped to this table's name. The loader finds this same object again
            ''' through ndTable and sets its _fields, so the value returned after the call is the
            ''' one just loaded. If the schema returned no column rows for the name, _fields stays
            ''' Nothing, Nothing is returned, and the next read queries the database again.
            ''' </summary>
            Private ReadOnly Property iTable_ndFields() As iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField() Implements iDb(Of T1, T2, T3, T4).iInfoTable.ndFields
                Get
                    If IsNothing(_fields) Then
                        _db.ndInfo.ndLoadFieldsInfo(_name)
                    End If
                    Return _fields
                End Get
            End Property

            ''' <summary>
            ''' Typed view of the same array. The cast holds because the stored array's runtime type
            ''' is a clsInfoField subclass array.
            ''' </summary>
            Public ReadOnly Property ndFields() As clsInfoField()
                Get
                    Return CType(iTable_ndFields, clsInfoField())
                End Get
            End Property

            ''' <summary>
            ''' Linear scan over the fields, loading them first if needed. The comparison ignores
            ''' case, so "nome" finds a column named "Nome". When nothing matches it throws a plain
            ''' Exception naming the field and the table; it never returns Nothing.
            ''' </summary>
            Private ReadOnly Property iTable_ndField(ByVal fieldName As String) As iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField Implements iDb(Of T1, T2, T3, T4).iInfoTable.ndField
                Get
                    For i As Integer = 0 To ndFields.Length - 1
                        If ndFields(i).ndColName.Equals(fieldName, StringComparison.OrdinalIgnoreCase) Then
                            Return ndFields(i)
                        End If
                    Next
                    Throw New Exception("Campo " & fieldName & " non trovato nella tabella " & ndName)
                End Get
            End Property

            Default Public ReadOnly Property ndField(ByVal fieldName As String) As clsInfoField
                Get
                    Return CType(iTable_ndField(fieldName), clsInfoField)
                End Get
            End Property


            ''' <summary>
            ''' Read-only snapshot of one column's schema row, fixed at construction. Precision,
            ''' scale and maximum length carry -1 when the loaders found no value for them.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Never)> _
            Public Class clsInfoField
                Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField

                Private _table As clsInfoTable
                Private _colName As String
                Private _default As Object
                Private _ordinal As Integer
                Private _nullable As Boolean
                Private _precision As Integer
                Private _scale As Integer
                Private _maxLength As Integer
                ''' <summary>
                ''' Kept as Object because the subclasses read it differently. Both loaders pass the
                ''' DATA_TYPE value as a String: the SQL Server field returns it as text, and the
                ''' Access field turns it back into an Integer with CInt.
                ''' </summary>
                Private _providerType As Object

                Public Sub New(ByVal table As clsInfoTable, ByVal colName As String, ByVal defaultVal As Object, ByVal ordinal As Integer, ByVal nullable As Boolean, ByVal precision As Integer, ByVal scale As Integer, ByVal maxLength As Integer, ByVal providerType As Object)
                    _table = table
                    _colName = colName
                    _default = defaultVal
                    _ordinal = ordinal
                    _nullable = nullable
                    _precision = precision
                    _scale = scale
                    _maxLength = maxLength
                    _providerType = providerType
                End Sub

                Public ReadOnly Property ndColName As String Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndColName
                    Get
                        Return _colName
                    End Get
                End Property

                Public ReadOnly Property ndDefault As Object Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndDefault
                    Get
                        Return _default
                    End Get
                End Property

                Public ReadOnly Property ndOrdinal As Integer Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndOrdinal
                    Get
                        Return _ordinal
                    End Get
                End Property

                Public ReadOnly Property ndNullable As Boolean Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndNullable
                    Get
                        Return _nullable
                    End Get
                End Property

                Public ReadOnly Property ndPrecision As Integer Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndPrecision
                    Get
                        Return _precision
                    End Get
                End Property

                Public ReadOnly Property ndScale As Integer Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndScale
                    Get
                        Return _scale
                    End Get
                End Property

                Public ReadOnly Property ndMaxLength As Integer Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndMaxLength
                    Get
                        Return _maxLength
                    End Get
                End Property

                Public ReadOnly Property ndProviderType As Object Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndProviderType
                    Get
                        Return _providerType
                    End Get
                End Property

                Public ReadOnly Property ndTable As iDb(Of T1, T2, T3, T4).iInfoTable Implements iDb(Of T1, T2, T3, T4).iInfoTable.iInfoField.ndTable
                    Get
                        Return _table
                    End Get
                End Property

            End Class

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Partial Public MustInherit Class clsInfo
            Implements iDb(Of T1, T2, T3, T4).iInfo

            ''' <summary>
            ''' Caches for the table list and the data types. Nothing means not loaded yet. Subclass
            ''' loaders allocate the derived array type so that the typed ndTables casts in the
            ''' subclasses succeed.
            ''' </summary>
            Protected _tables() As clsInfoTable
            Protected _dataTypes() As clsInfoDataType
            Private _db As iDb(Of T1, T2, T3, T4)

            Public Sub New(ByVal db As iDb(Of T1, T2, T3, T4))
                _db = db
            End Sub

            ''' <summary>
            ''' The first access runs ndLoadTablesInfo, and the array is then reused for the life of
            ''' this info object. Nothing here clears it, so tables created later are not seen by
            ''' this instance.
            ''' </summary>
            Private ReadOnly Property iiInfo_ndTables() As iDb(Of T1, T2, T3, T4).iInfoTable() Implements iDb(Of T1, T2, T3, T4).iInfo.ndTables
                Get
                    If IsNothing(_tables) Then
                        ndLoadTablesInfo()
                    End If
                    Return _tables
                End Get
            End Property

            ''' <summary>
            ''' Typed counterpart of the interface property; it shares the same lazy load and cache.
            ''' </summary>
            Public ReadOnly Property ndTables() As clsInfoTable()
                Get
                    Return CType(iiInfo_ndTables, clsInfoTable())
                End Get
            End Property

            Public ReadOnly Property ndDb As iDb(Of T1, T2, T3, T4)
                Get
                    Return _db
                End Get
            End Property

            ''' <summary>
            ''' Case-insensitive linear search over the cached tables. Both field loaders depend on
            ''' it to map each column row back to its shared table object, and it throws "Tabella
            ''' ... non trovata" for unknown names.
            ''' </summary>
            Private ReadOnly Property iiInfo_ndTable(ByVal tableName As String) As iDb(Of T1, T2, T3, T4).iInfoTable Implements iDb(Of T1, T2, T3, T4).iInfo.ndTable
                Get
                    Dim tables = ndTables
                    For i As Integer = 0 To tables.Length - 1
                        If tables(i).ndName.Equals(tableName, StringComparison.OrdinalIgnoreCase) Then
                            Return tables(i)
                        End If
                    Next
                    Throw New Exception("Tabella " & tableName & " non trovata")
                End Get
            End Property

            Default Public ReadOnly Property ndTable(ByVal tableName As String) As clsInfoTable
                Get
                    Return CType(iiInfo_ndTable(tableName), clsInfoTable)
                End Get
            End Property

            ''' <summary>
            ''' Same lazy pattern as the tables: ndLoadDataTypesInfo must fill _dataTypes, otherwise
            ''' Nothing is returned and every later read retries the load.
            ''' </summary>
            Public ReadOnly Property ndDataTypes() As iDb(Of T1, T2, T3, T4).iInfoDataType() Implements iDb(Of T1, T2, T3, T4).iInfo.ndDataTypes
                Get
                    If IsNothing(_dataTypes) Then
                        ndLoadDataTypesInfo()
                    End If
                    Return _dataTypes
                End Get
            End Property

            ''' <summary>
            ''' Contract for providers: ndLoadTablesInfo must assign _tables, and ndLoadFieldsInfo
            ''' must set _fields on the table objects. An empty tableName means load the columns of
            ''' all tables.
            ''' </summary>
            Public MustOverride Sub ndLoadTablesInfo() Implements iDb(Of T1, T2, T3, T4).iInfo.ndLoadTablesInfo
            Public MustOverride Sub ndLoadFieldsInfo(Optional ByVal tableName As String = "") Implements iDb(Of T1, T2, T3, T4).iInfo.ndLoadFieldsInfo

        End Class

#End Region

        ''' <summary>
        ''' Must return a connection that is already open. The caller owns it and is responsible for
        ''' disposing it, as the loaders do with Using.
        ''' </summary>
        Public MustOverride Function ndOpenCn() As T1 Implements iDb(Of T1, T2, T3, T4).ndOpenCn

        ''' <summary>
        ''' Wraps a schema table whose rows carry ColumnName, ColumnOrdinal, IsKey, isHidden and the
        ''' other columns read below. Hidden rows are removed and each visible row becomes a
        ''' clsInfoCol keyed by its column name.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsGetSchemaRis
            Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis

            Private _dt As DataTable
            ''' <summary>
            ''' Keyed by column name through the ndGen comparer. A second visible row with an equal
            ''' key makes Add throw during construction.
            ''' </summary>
            Private _lstInfoCol As New Dictionary(Of String, iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol)(New ndGen.clsCaseInsensitiveEqualityComparer)

            Public Sub New(ByVal dt As DataTable)
                _dt = dt
                Dim dr As DataRow
                ' Walks backwards so that RemoveAt(i) only shifts rows that were already visited.
                ' With three rows where row 1 is hidden, row 2 is handled first, then row 1 is
                ' removed, and row 0 stays at index 0. The DataTable passed in is changed in
                ' place, so ndDt then holds only the visible rows.
                For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                    dr = dt.Rows(i)
                    If CBool(dr("isHidden")) Then
                        dt.Rows.RemoveAt(i)
                    Else
                        _lstInfoCol.Add(CStr(dr("ColumnName")), New clsInfoCol(dr))
                    End If
                Next
            End Sub

            Public ReadOnly Property ndDt As DataTable Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.ndDt
                Get
                    Return _dt
                End Get
            End Property

            Public ReadOnly Property ndLstInfoCol() As Dictionary(Of String, iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol) Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.ndLstInfoCol
                Get
                    Return _lstInfoCol
                End Get
            End Property


            Public Class clsInfoCol
                Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol

                Private _colName As String
                Private _ordinal As Integer
                Private _isKey As Boolean
                Private _nullable As Boolean
                Private _precision As Integer
                Private _scale As Integer
                Private _maxLength As Integer
                Private _providerType As Integer
                Private _VBType As Type

                ''' <summary>
                ''' Each value is converted directly with CInt, CBool or CType. A DBNull in any of
                ''' these schema columns makes the conversion throw, so the constructor requires
                ''' non-null values in all of them.
                ''' </summary>
                Public Sub New(ByVal dr As DataRow)
                    _colName = CStr(dr("ColumnName"))
                    _ordinal = CInt(dr("ColumnOrdinal"))
                    _isKey = CBool(dr("IsKey"))
                    _nullable = CBool(dr("AllowDBNull"))
                    _precision = CInt(dr("NumericPrecision"))
                    _scale = CInt(dr("NumericScale"))
                    _maxLength = CInt(dr("ColumnSize"))
                    _providerType = CInt(dr("ProviderType"))
                    _VBType = CType(dr("DataType"), Type)
                End Sub

                Public ReadOnly Property ndColName As String Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndColName
                    Get
                        Return _colName
                    End Get
                End Property

                Public ReadOnly Property ndOrdinal As Integer Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndOrdinal
                    Get
                        Return _ordinal
                    End Get
                End Property

                Public ReadOnly Property ndIsKey As Boolean Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndIsKey
                    Get
                        Return _isKey
                    End Get
                End Property

                Public ReadOnly Property ndMaxLength As Integer Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndMaxLength
                    Get
                        Return _maxLength
                    End Get
                End Property

                Public ReadOnly Property ndNullable As Boolean Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndNullable
                    Get
                        Return _nullable
                    End Get
                End Property

                Public ReadOnly Property ndPrecision As Integer Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndPrecision
                    Get
                        Return _precision
                    End Get
                End Property

                Public ReadOnly Property ndProviderType As Integer Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndProviderType
                    Get
                        Return _providerType
                    End Get
                End Property

                Public ReadOnly Property ndScale As Integer Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndScale
                    Get
                        Return _scale
                    End Get
                End Property

                Public ReadOnly Property ndVBType As Type Implements iDb(Of T1, T2, T3, T4).iGetSchemaRis.iInfoCol.ndVBType
                    Get
                        Return _VBType
                    End Get
                End Property

            End Class

        End Class

#Region " Method "

        ''' <summary>
        ''' Pattern shared by the ndExeDR, ndExeDT, ndExeNonQuery and ndExeScalar overloads that
        ''' take a transaction. A Nothing transaction falls back to the overload without one;
        ''' otherwise the work goes to _DbTransaction with the transaction first, so a caller can
        ''' pass an optional transaction without branching.
        ''' </summary>
        Public Function ndExeDR(ByVal qry As String, ByVal t As T2) As DataRow Implements iDb(Of T1, T2, T3, T4).ndExeDR
            If IsNothing(t) Then
                Return ndExeDR(qry)
            Else
                Return _DbTransaction.ndExeDR(t, qry)
            End If
        End Function

        Public Function ndExeDT(ByVal qry As String, ByVal t As T2) As DataTable Implements iDb(Of T1, T2, T3, T4).ndExeDT
            If IsNothing(t) Then
                Return ndExeDT(qry)
            Else
                Return _DbTransaction.ndExeDT(t, qry)
            End If
        End Function

        Public Function ndExeNonQuery(ByVal qry As String, ByVal t As T2) As Integer Implements iDb(Of T1, T2, T3, T4).ndExeNonQuery
            If IsNothing(t) Then
                Return ndExeNonQuery(qry)
            Else
                Return _DbTransaction.ndExeNonQuery(t, qry)
            End If
        End Function

        ''' <summary>
        ''' Forwards with Nothing as the parameter array, so reads without parameters and reads with
        ''' parameters share one implementation.
        ''' </summary>
        Public Sub ndExeReader(ByVal ris As List(Of Object()), ByVal qry As String) Implements iDb(Of T1, T2, T3, T4).ndExeReader
            ndExeReader(ris, qry, Nothing)
        End Sub

        Public Function ndExeScalar(ByVal qry As String, ByVal t As T2) As Object Implements iDb(Of T1, T2, T3, T4).ndExeScalar
            If IsNothing(t) Then
                Return ndExeScalar(qry)
            Else
                Return _DbTransaction.ndExeScalar(t, qry)
            End If
        End Function

#End Region

    End Class

#Region "Interface IDB-IInfo"

    ''' <summary>
    ''' Provider-neutral contract. Its nested interfaces mirror the nested classes of clsDb, so
    ''' callers can work through iDb without knowing the provider.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Interface iDb(Of T1 As DbConnection, T2 As DbTransaction, T3 As DbCommand, T4 As DbParameter)

        Function ndOpenCn() As T1

        ReadOnly Property ndInfo() As iInfo
        ReadOnly Property ndItem(ByVal tableName As String) As iInfoTable

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Interface iInfo

            ReadOnly Property ndTables() As iInfoTable()
            Default ReadOnly Property ndTable(ByVal tableName As String) As iInfoTable
            ReadOnly Property ndDataTypes() As iInfoDataType()

            Sub ndLoadDataTypesInfo()
            Sub ndLoadTablesInfo()
            Sub ndLoadFieldsInfo(Optional ByVal tableName As String = "")

        End Interface

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Interface iInfoTable

            ReadOnly Property ndDb() As iDb(Of T1, T2, T3, T4)
            ReadOnly Property ndName() As String
            ReadOnly Property ndFields() As iInfoField()
            Default ReadOnly Property ndField(ByVal fieldName As String) As iInfoField

            <EditorBrowsable(EditorBrowsableState.Never)> _
            Interface iInfoField
                ReadOnly Property ndColName() As String
                ReadOnly Property ndDefault() As Object
                ReadOnly Property ndOrdinal() As Integer
                ReadOnly Property ndNullable() As Boolean
                ReadOnly Property ndPrecision() As Integer
                ReadOnly Property ndScale() As Integer
                ReadOnly Property ndMaxLength() As Integer
                ReadOnly Property ndProviderType() As Object
                ReadOnly Property ndTable() As iInfoTable

            End Interface

        End Interface

        ''' <summary>
        ''' One entry of the provider's data-type list: a name, a data type string and a numeric
        ''' provider type code.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Interface iInfoDataType
            ReadOnly Property ndName() As String
            ReadOnly Property ndDataType() As String
            ReadOnly Property ndProviderDbType() As Integer
        End Interface

        ''' <summary>
        ''' Result of ndGetSchema: the filtered schema DataTable plus per-column descriptors looked
        ''' up by column name.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Interface iGetSchemaRis

            ReadOnly Property ndDt() As DataTable
            ReadOnly Property ndLstInfoCol() As Dictionary(Of String, iInfoCol)

            <EditorBrowsable(EditorBrowsableState.Never)> _
            Interface iInfoCol
                ReadOnly Property ndColName() As String
                ReadOnly Property ndOrdinal() As Integer
                ReadOnly Property ndIsKey() As Boolean
                ReadOnly Property ndMaxLength() As Integer
                ReadOnly Property ndNullable() As Boolean
                ReadOnly Property ndPrecision() As Integer
                ReadOnly Property ndProviderType() As Integer
                ReadOnly Property ndScale() As Integer
                ReadOnly Property ndVBType() As Type
            End Interface

        End Interface

#Region " ndExe "

        ''' <summary>
        ''' The reader overloads fill a list supplied by the caller instead of returning one.
        ''' </summary>
        Sub ndExeReader(ByVal ris As List(Of Object()), ByVal sql As String)
        Sub ndExeReader(ByVal ris As List(Of Object()), ByVal sql As String, ByVal par() As T4)
        Sub ndExeReader(ByVal ris As List(Of Object()), ByVal cmd As T3)

        Function ndExeNonQuery(ByVal qry As String, ByVal t As T2) As Integer
        Function ndExeNonQuery(ByVal qry As String) As Integer
        Function ndExeNonQuery(ByVal cmd As T3) As Integer

        Function ndExeScalar(ByVal qry As String, ByVal t As T2) As Object
        Function ndExeScalar(ByVal qry As String) As Object
        Function ndExeScalar(ByVal cmd As T3) As Object

        Function ndExeDT(ByVal qry As String) As DataTable
        Function ndExeDT(ByVal qry As String, ByVal t As T2) As DataTable
        Function ndExeDT(ByVal cmd As T3) As DataTable

        Function ndExeDR(ByVal qry As String, ByVal t As T2) As DataRow
        Function ndExeDR(ByVal qry As String) As DataRow
        Function ndExeDR(ByVal cmd As T3) As DataRow
#End Region

        Function ndGetSchema(ByVal sql As String) As iGetSchemaRis

    End Interface

#End Region

#Region "Sql Server"

    ''' <summary>
    ''' SQL Server provider. It connects through SqlClient with SQL authentication, and schema and
    ''' type metadata come from GetSchema.
    ''' </summary>
    Public Class clsDbSql
        Inherits clsDb(Of SqlConnection, SqlTransaction, SqlCommand, SqlParameter)

        ''' <summary>
        ''' Protected so that the nested clsSmo can read it and point the management objects at the
        ''' same server and credentials.
        ''' </summary>
        Protected _StrConnection As String
        Protected _databaseName As String
        Private _smo As clsSmo

        Public Sub New(ByVal istanza As String, ByVal database As String, ByVal user As String, ByVal pwd As String, ByVal minPoolSize As Integer, ByVal maxPoolSize As Integer)
            ' MultipleActiveResultSets=true lets several readers stay open on one connection.
            ' Every ndOpenCn uses this same string, so all connections share one pool bounded by
            ' the given minimum and maximum sizes.
            _StrConnection = "Data Source=" & istanza & ";Initial Catalog=" & database & ";Integrated Security=False;User Id=" & user & "; Password=" & pwd & "; Min Pool Size=" & minPoolSize & "; Max Pool Size=" & maxPoolSize & ";MultipleActiveResultSets=true;"
            _databaseName = database
            ' Created here so that ndInfo and ndItem work right away; no metadata is read until a
            ' table is first requested.
            _info = New clsInfoSql(Me)
        End Sub

        ''' <summary>
        ''' Opens a new pooled connection on every call. If Open throws, the exception propagates
        ''' and no connection is returned.
        ''' </summary>
        Public Overrides Function ndOpenCn() As SqlConnection
            ndOpenCn = New SqlConnection(_StrConnection)
            ndOpenCn.Open()
        End Function

        Public ReadOnly Property ndDatabaseName() As String
            Get
                Return _databaseName
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base indexer with a typed result. The cast is valid because clsInfoSql only
        ''' ever creates clsInfoTableSql objects.
        ''' </summary>
        Default Public Overloads ReadOnly Property ndItem(ByVal tableName As String) As clsInfoTableSql
            Get
                Return CType(MyBase.ndItem(tableName), clsInfoTableSql)
            End Get
        End Property

        Public Overloads ReadOnly Property ndInfo() As clsInfoSql
            Get
                Return CType(MyBase.ndInfo, clsInfoSql)
            End Get
        End Property

        ''' <summary>
        ''' The management-objects helper is built on first use, and its constructor prepares the
        ''' server object; later reads return the same instance.
        ''' </summary>
        Public ReadOnly Property ndSmo() As clsSmo
            Get
                If IsNothing(_smo) Then
                    _smo = New clsSmo(Me)
                End If
                Return _smo
            End Get
        End Property

#Region " Info "

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoTableSql
            Inherits clsInfoTable

            Public Sub New(ByVal name As String, ByVal db As clsDbSql)
                MyBase.New(name, db)
            End Sub

            Public Overloads ReadOnly Property ndFields() As clsInfoFieldSql()
                Get
                    Return CType(MyBase.ndFields, clsInfoFieldSql())
                End Get
            End Property

            Default Public Overloads ReadOnly Property ndField(ByVal fieldName As String) As clsInfoFieldSql
                Get
                    Return CType(MyBase.ndField(fieldName), clsInfoFieldSql)
                End Get
            End Property

            ''' <summary>
            ''' A new command is built on each read, so cache the returned object when inserting
            ''' many rows. The names in colDaEscludere are left out of both the column list and the
            ''' parameters.
            ''' </summary>
            Public ReadOnly Property ndGetCmdInsert(ByVal ParamArray colDaEscludere() As String) As clsCmdInsert
                Get
                    Return New clsCmdInsert(Me, colDaEscludere)
                End Get
            End Property

            ''' <summary>
            ''' Same column list and parameter types as this table, but the INSERT targets
            ''' tableNameForInsert instead. An empty name falls back to this table.
            ''' </summary>
            Public ReadOnly Property ndGetCmdInsertToTable(ByVal tableNameForInsert As String, ByVal ParamArray colDaEscludere() As String) As clsCmdInsert
                Get
                    Return New clsCmdInsert(tableNameForInsert, Me, colDaEscludere)
                End Get
            End Property

            ''' <summary>
            ''' Parameterized INSERT built from table metadata. Each included column becomes a
            ''' parameter named "@" plus the column name, typed from ndSqlDbType, and each execution
            ''' copies a DataRow's values into those parameters.
            ''' </summary>
            Public Class clsCmdInsert

                Private _cmd As SqlCommand
                Private _table As clsInfoTableSql

                Public Sub New(ByVal table As clsInfoTableSql, ByVal ParamArray colDaEscludere() As String)
                    Me.New("", table, colDaEscludere)
                End Sub

                Public Sub New(ByVal tableNameForInsert As String, ByVal table As clsInfoTableSql, ByVal ParamArray colDaEscludere() As String)
                    _table = table
                    _cmd = New SqlCommand
                    Dim sCol As New StringBuilder(250)
                    Dim sVal As New StringBuilder(250)
                    For Each col In table.ndFields
                        If Not _string.ndIsInList(col.ndColName, colDaEscludere) Then
                            If sCol.Length = 0 Then
                                sCol.Append(col.ndColName)
                                sVal.Append("@" & col.ndColName)
                            Else
                                sCol.Append(", " & col.ndColName)
                                sVal.Append(", @" & col.ndColName)
                            End If
                            ' Reading ndSqlDbType may load the data-type list, and it throws "Tipo
                            ' non trovato" when the column's DATA_TYPE has no match, so building
                            ' the command fails in that case.
                            _cmd.Parameters.Add("@" & col.ndColName, col.ndSqlDbType)
                        End If
                    Next
                    If tableNameForInsert = "" Then tableNameForInsert = _table.ndName
                    _cmd.CommandText = "Insert Into " & tableNameForInsert & " (" & sCol.ToString & ") Values (" & sVal.ToString & ")"
                End Sub

                ''' <summary>
                ''' Every column of dr.Table needs a matching parameter; a column that was excluded,
                ''' or that is absent from the table, makes the Parameters lookup throw. Parameters
                ''' whose columns are not in dr keep the value from the previous call. The return
                ''' value is whatever _DbCommand.ndExeNonQuery returns.
                ''' </summary>
                Public Function ndExeNonQuery(ByVal dr As DataRow) As Object
                    Dim colName As String
                    For i As Integer = 0 To dr.Table.Columns.Count - 1
                        colName = dr.Table.Columns(i).ColumnName
                        _cmd.Parameters("@" & colName).Value = dr(colName)
                    Next
                    ' With no connection bound, a connection is opened for this one call and
                    ' disposed right after, then cleared so the next call opens a fresh one. A
                    ' connection bound by the overloads below is used as is and stays on the
                    ' command.
                    If IsNothing(_cmd.Connection) Then
                        Using cn = _table.ndDb.ndOpenCn
                            _cmd.Connection = cn
                            ndExeNonQuery = _DbCommand.ndExeNonQuery(_cmd)
                        End Using
                        ' la connessione chiusa non resta sul comando
                        _cmd.Connection = Nothing
                    Else
                        ndExeNonQuery = _DbCommand.ndExeNonQuery(_cmd)
                    End If
                End Function

                ''' <summary>
                ''' The connection stays attached to the command after this call, so later
                ''' ndExeNonQuery(dr) calls reuse it instead of opening their own.
                ''' </summary>
                Public Function ndExeNonQuery(ByVal cn As SqlConnection, ByVal dr As DataRow) As Object
                    _cmd.Connection = cn
                    ndExeNonQuery = ndExeNonQuery(dr)
                End Function

                ''' <summary>
                ''' Uses the transaction's own connection and enlists the command in it. Both the
                ''' connection and the Transaction stay set on the command after the call returns.
                ''' </summary>
                Public Function ndExeNonQuery(ByVal t As SqlTransaction, ByVal dr As DataRow) As Object
                    _cmd.Connection = t.Connection
                    _cmd.Transaction = t
                    ndExeNonQuery = ndExeNonQuery(dr)
                End Function

            End Class

        End Class

        ''' <summary>
        ''' SQL Server column: the provider type is the DATA_TYPE text, such as "nvarchar", and it
        ''' is resolved to a SqlDbType on first use.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoFieldSql
            Inherits clsInfoTable.clsInfoField

            ''' <summary>
            ''' -1 is the "not resolved yet" marker; SqlDbType members start at 0, so the value
            ''' cannot collide with a real type.
            ''' </summary>
            Private _sqlDbType As SqlDbType = -1
            Public Sub New(ByVal table As clsInfoTableSql, ByVal colName As String, ByVal defaultVal As Object, ByVal ordinal As Integer, ByVal nullable As Boolean, ByVal precision As Integer, ByVal scale As Integer, ByVal maxLength As Integer, ByVal providerType As String)
                MyBase.New(table, colName, defaultVal, ordinal, nullable, precision, scale, maxLength, providerType)
            End Sub

            Public Overloads ReadOnly Property ndProviderType() As String
                Get
                    Return CStr(MyBase.ndProviderType)
                End Get
            End Property

            ''' <summary>
            ''' Resolves once and caches the result. It looks for a data type whose ndName equals
            ''' ndProviderType, for example "int", and casts that entry's ndProviderDbType to
            ''' SqlDbType. With no match it throws and the value stays -1, so the next read searches
            ''' again.
            ''' </summary>
            Public ReadOnly Property ndSqlDbType() As SqlDbType
                Get
                    Dim dataTypes As iDb(Of SqlConnection, SqlTransaction, SqlCommand, SqlParameter).iInfoDataType()
                    Dim i As Integer
                    If _sqlDbType = -1 Then
                        ' Follows the table to its db and info to reach the data-type list,
                        ' loading it on first use.
                        dataTypes = ndTable.ndDb.ndInfo.ndDataTypes
                        For i = 0 To dataTypes.Length - 1
                            If dataTypes(i).ndName = ndProviderType Then
                                _sqlDbType = CType(dataTypes(i).ndProviderDbType, SqlDbType)
                                Exit For
                            End If
                        Next
                        If _sqlDbType = -1 Then
                            Throw New Exception("Tipo non trovato")
                        End If
                    End If
                    Return _sqlDbType
                End Get
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoSql
            Inherits clsInfo

            Public Sub New(ByVal db As clsDbSql)
                MyBase.New(db)
            End Sub

            ''' <summary>
            ''' The fourth restriction filters on the table type, so "BASE TABLE" leaves views out
            ''' of the list. The connection is disposed before the objects are built.
            ''' </summary>
            Public Overrides Sub ndLoadTablesInfo()
                Dim dt As DataTable
                Dim restrictions() As String = {Nothing, Nothing, Nothing, "BASE TABLE"}
                Using cn = ndDb.ndOpenCn
                    dt = cn.GetSchema("tables", restrictions)
                End Using
                ' The array is sized from the row count. Zero rows give a zero-length array rather
                ' than Nothing, so the lazy load does not repeat. It is declared as the derived
                ' type so that the typed ndTables casts hold.
                Dim tables(dt.Rows.Count - 1) As clsInfoTableSql
                _tables = tables
                Dim dr As DataRow
                For i As Integer = 0 To dt.Rows.Count - 1
                    dr = dt.Rows(i)
                    _tables(i) = New clsInfoTableSql(CStr(dr("table_name")), CType(ndDb, clsDbSql))
                Next
            End Sub

            ''' <summary>
            ''' The third restriction is the table name. An empty name reads every column in the
            ''' database in one query, and rows belonging to tables outside ndTables are then
            ''' dropped.
            ''' </summary>
            Public Overrides Sub ndLoadFieldsInfo(Optional ByVal tableName As String = "")

                Dim dt As DataTable
                Dim restrictions() As String
                If tableName = "" Then
                    restrictions = {Nothing, Nothing, Nothing, Nothing}
                Else
                    restrictions = {Nothing, Nothing, tableName, Nothing}
                End If
                ' Reading ndTables here makes sure the table list is loaded before the columns,
                ' since both the filter and ndTable depend on it.
                Dim tables = ndTables

                'Limitazione get tables perché altrimenti non legge le tabelle con nomi speciali tipo Nome Cognome
                'e anche perché mi legge le tabelle nonostante il db non fosse modificato
                Dim tableNames As HashSet(Of String) = Nothing
                ' The name filter is built only for a full load; when a single name is given, its
                ' rows are used without filtering. The HashSet uses its default string comparer.
                If tableName = "" Then
                    tableNames = New HashSet(Of String)
                    For Each table In tables
                        tableNames.Add(table.ndName)
                    Next
                End If

                Using cn = ndDb.ndOpenCn
                    'Non estrae le colonne delle tabelle che non sono in _tables (ad es tabella aggiunta ma db non aggiornato causa GetSchema)
                    dt = cn.GetSchema("columns", restrictions)
                End Using
                Dim curTableName As String = ""
                Dim curTable As clsInfoTableSql = Nothing
                Dim lst As New Dictionary(Of String, List(Of clsInfoFieldSql))(New ndGen.clsCaseInsensitiveEqualityComparer)
                ' Grouping assumes that each table's rows arrive together. Every change of name
                ' calls lst.Add, so if a table's rows appeared again after another table's, Add
                ' would throw on the repeated key.
                For Each dr As DataRow In dt.Rows
                    Dim t = CStr(dr("table_name"))
                    If Not IsNothing(tableNames) AndAlso Not tableNames.Contains(t) Then Continue For
                    If t <> curTableName Then
                        curTableName = t
                        lst.Add(t, New List(Of clsInfoFieldSql))
                        ' ndTable throws when the rows name a table that is not in the cached
                        ' list. That can happen when a single tableName is passed for a view or
                        ' for a table created after the list was cached.
                        curTable = ndTable(t)
                    End If
                    lst(curTableName).Add(New clsInfoFieldSql(curTable, _
                                  CStr(dr("COLUMN_NAME")), _
                                  dr("COLUMN_DEFAULT"), _
                                  CInt(dr("ORDINAL_POSITION")), _
                                  IIf(dr("IS_NULLABLE") = "NO", False, True), _
                                  CInt(nvl(dr("NUMERIC_PRECISION"), -1)), _
                                  CInt(nvl(dr("NUMERIC_SCALE"), -1)), _
                                  CInt(nvl(dr("CHARACTER_MAXIMUM_LENGTH"), -1)), _
                                  CStr(dr("DATA_TYPE")) _
                              )
                    )
                Next
                ' Only tables that produced at least one column row get _fields; every other table
                ' keeps Nothing.
                For Each kvp As KeyValuePair(Of String, List(Of clsInfoFieldSql)) In lst
                    ndTable(kvp.Key)._fields = kvp.Value.ToArray
                Next

            End Sub

            Public Overloads ReadOnly Property ndTables() As clsInfoTableSql()
                Get
                    Return CType(MyBase.ndTables, clsInfoTableSql())
                End Get
            End Property

            Default Public Overloads ReadOnly Property ndTable(ByVal tableName As String) As clsInfoTableSql
                Get
                    Return CType(MyBase.ndTable(tableName), clsInfoTableSql)
                End Get
            End Property

        End Class

#End Region

        ''' <summary>
        ''' Scripting helper built on the server management objects and tied to one clsDbSql. The
        ''' database is chosen by ndDatabaseName on each call.
        ''' </summary>
        Public Class clsSmo

            Private _smoServer As Microsoft.SqlServer.Management.Smo.Server
            Private _db As clsDbSql

            Public Sub New(ByVal db As clsDbSql)
                _db = db
                ndConnect()
            End Sub

            ''' <summary>
            ''' Reuses the ADO.NET connection string, so the management objects target the same
            ''' instance with the same credentials as the query connections.
            ''' </summary>
            Private Sub ndConnect()
                Dim sc As New Microsoft.SqlServer.Management.Common.ServerConnection
                sc.ConnectionString = _db._StrConnection
                _smoServer = New Microsoft.SqlServer.Management.Smo.Server(sc)
            End Sub

            ''' <summary>
            ''' Defaults: no indexes, default constraints included, and collation left out.
            ''' NoCollation is the inverse of blnCollate, hence the Not.
            ''' </summary>
            Public Function ndGetCreateTableScript(ByVal tableName As String, _
                    Optional ByVal blnIndexes As Boolean = False, _
                    Optional ByVal blnDefault As Boolean = True, _
                    Optional ByVal blnCollate As Boolean = False) As Specialized.StringCollection

                Dim so As New Microsoft.SqlServer.Management.Smo.ScriptingOptions
                so.Indexes = blnIndexes
                so.NoCollation = Not blnCollate
                so.DriDefaults = blnDefault

                Return ndGetCreateTableScript(tableName, so)

            End Function

            ''' <summary>
            ''' Looks up the database by the name given to the clsDbSql constructor and the table by
            ''' name, then returns the script lines the options produce.
            ''' </summary>
            Public Function ndGetCreateTableScript(ByVal tableName As String, _
                    ByVal so As Microsoft.SqlServer.Management.Smo.ScriptingOptions) As Specialized.StringCollection

                Dim db = _smoServer.Databases(_db.ndDatabaseName)
                Dim tbl = db.Tables(tableName)
                Return tbl.Script(so)

            End Function
            Public Function ndGetCreateViewScript(ByVal viewName As String) As Specialized.StringCollection
                Dim db = _smoServer.Databases(_db.ndDatabaseName)
                Dim view = db.Views(viewName)
                Return view.Script()
            End Function
            ''' <summary>
            ''' Flattens the scripts of every view that is not a system object into one array,
            ''' keeping each view's lines in order.
            ''' </summary>
            Public Function ndGetCreateViewsScript() As String()
                Dim lst As New List(Of String)
                Dim db = _smoServer.Databases(_db.ndDatabaseName)
                For Each view As Microsoft.SqlServer.Management.Smo.View In db.Views
                    If view.IsSystemObject Then Continue For
                    For Each s In view.Script()
                        lst.Add(s)
                    Next
                Next
                Return lst.ToArray
            End Function

        End Class

    End Class

#End Region

#Region "Ms Access"

    ''' <summary>
    ''' Access provider: it opens the database file through the Jet 4.0 OLE DB provider and reads
    ''' its metadata with OleDb GetSchema.
    ''' </summary>
    Public Class clsDbMdb
        Inherits clsDb(Of OleDbConnection, OleDbTransaction, OleDbCommand, OleDbParameter)

        Protected _StrConnection As String

        Public Sub New(ByVal nomeFile As String)
            _StrConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & nomeFile & ";Persist Security Info=True"
            _info = New clsInfoMdb(Me)
        End Sub

        ''' <summary>
        ''' Same contract as the SQL Server version: each call opens a new connection that the
        ''' caller disposes.
        ''' </summary>
        Public Overrides Function ndOpenCn() As OleDbConnection
            ndOpenCn = New OleDbConnection(_StrConnection)
            ndOpenCn.Open()
        End Function

        ''' <summary>
        ''' Shadows the base indexer; the cast holds because clsInfoMdb creates only clsInfoTableMdb
        ''' objects.
        ''' </summary>
        Default Public Overloads ReadOnly Property ndItem(ByVal tableName As String) As clsInfoTableMdb
            Get
                Return CType(MyBase.ndItem(tableName), clsInfoTableMdb)
            End Get
        End Property

        Public Overloads ReadOnly Property ndInfo() As clsInfoMdb
            Get
                Return CType(MyBase.ndInfo, clsInfoMdb)
            End Get
        End Property

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoTableMdb
            Inherits clsInfoTable

            Public Sub New(ByVal name As String, ByVal db As clsDbMdb)
                MyBase.New(name, db)
            End Sub

            Public Overloads ReadOnly Property ndFields() As clsInfoFieldMdb()
                Get
                    Return CType(MyBase.ndFields, clsInfoFieldMdb())
                End Get
            End Property

            Default Public Overloads ReadOnly Property ndField(ByVal fieldName As String) As clsInfoFieldMdb
                Get
                    Return CType(MyBase.ndField(fieldName), clsInfoFieldMdb)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Access column: DATA_TYPE is stored as text, and ndProviderType turns it back into its
        ''' numeric code.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoFieldMdb
            Inherits clsInfoTable.clsInfoField

            Public Sub New(ByVal table As clsInfoTableMdb, ByVal colName As String, ByVal defaultVal As Object, ByVal ordinal As Integer, ByVal nullable As Boolean, ByVal precision As Integer, ByVal scale As Integer, ByVal maxLength As Integer, ByVal providerType As String)
                MyBase.New(table, colName, defaultVal, ordinal, nullable, precision, scale, maxLength, providerType)
            End Sub

            ''' <summary>
            ''' CInt converts the stored DATA_TYPE string back to a number, and ndOleDbType casts
            ''' that number to OleDbType.
            ''' </summary>
            Public Overloads ReadOnly Property ndProviderType() As Integer
                Get
                    Return CInt(MyBase.ndProviderType)
                End Get
            End Property

            Public ReadOnly Property ndOleDbType() As OleDbType
                Get
                    Return CType(ndProviderType, OleDbType)
                End Get
            End Property

            Private Function ndGetOleDbTypeFromProviderType(ByVal providerType As String) As OleDbType
                Select Case providerType.ToLower
                    Case "bit"
                        Return SqlDbType.Bit
                    Case "tinyint"
                        Return SqlDbType.TinyInt
                    Case "smallint"
                        Return SqlDbType.SmallInt
                    Case "int"
                        Return SqlDbType.Int
                    Case "bigint"
                        Return SqlDbType.BigInt
                    Case "real"
                        Return SqlDbType.Real
                    Case "float"
                        Return SqlDbType.Float
                    Case "smallmoney"
                        Return SqlDbType.SmallMoney
                    Case "money"
                        Return SqlDbType.Money
                    Case "numeric", "decimal"
                        Return SqlDbType.Decimal
                    Case "smalldatetime"
                        Return SqlDbType.SmallDateTime
                    Case "datetime"
                        Return SqlDbType.DateTime
                    Case "char"
                        Return SqlDbType.Char
                    Case "varchar"
                        Return SqlDbType.VarChar
                    Case "text"
                        Return SqlDbType.Text
                    Case "nchar"
                        Return SqlDbType.NChar
                    Case "nvarchar"
                        Return SqlDbType.NVarChar
                    Case "ntext"
                        Return SqlDbType.NText
                    Case "binary"
                        Return SqlDbType.Binary
                    Case "varbinary"
                        Return SqlDbType.VarBinary
                    Case "image"
                        Return SqlDbType.Image
                    Case Else
                        Throw New Exception("ProviderType non riconosciuto")
                End Select
            End Function

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Class clsInfoMdb
            Inherits clsInfo

            Public Sub New(ByVal db As clsDbMdb)
                MyBase.New(db)
            End Sub

            ''' <summary>
            ''' Restricting the table type to "TABLE" keeps the list to user tables only. An empty
            ''' result gives a zero-length array, as in the SQL Server version.
            ''' </summary>
            Public Overrides Sub ndLoadTablesInfo()
                Dim dt As DataTable
                Dim restrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
                Using cn = ndDb.ndOpenCn
                    dt = cn.GetSchema("tables", restrictions)
                End Using
                Dim tables(dt.Rows.Count - 1) As clsInfoTableMdb
                _tables = tables
                Dim dr As DataRow
                For i As Integer = 0 To dt.Rows.Count - 1
                    dr = dt.Rows(i)
                    _tables(i) = New clsInfoTableMdb(CStr(dr("table_name")), CType(ndDb, clsDbMdb))
                Next
            End Sub

            ''' <summary>
            ''' Same grouping and filtering as the SQL Server loader, but the column schema is read
            ''' before the table list. IS_NULLABLE is read as a Boolean with CBool instead of being
            ''' compared to "NO".
            ''' </summary>
            Public Overrides Sub ndLoadFieldsInfo(Optional ByVal tableName As String = "")

                Dim dt As DataTable
                Dim restrictions() As String
                If tableName = "" Then
                    restrictions = {Nothing, Nothing, Nothing, Nothing}
                Else
                    restrictions = {Nothing, Nothing, tableName, Nothing}
                End If

                Using cn = ndDb.ndOpenCn
                    dt = cn.GetSchema("Columns", restrictions)
                End Using

                'Limitazione get tables perché altrimenti non legge le tabelle con nomi speciali tipo Nome Cognome
                'e anche perché mi legge le tabelle nonostante il db non fosse modificato
                Dim tableNames As HashSet(Of String) = Nothing
                ' On a full load this is the first read of ndTables, so here the table list is
                ' fetched after the column query has already run.
                If tableName = "" Then
                    tableNames = New HashSet(Of String)
                    For Each table In ndTables
                        tableNames.Add(table.ndName)
                    Next
                End If

                Dim curTableName As String = ""
                Dim curTable As clsInfoTableMdb = Nothing
                Dim lst As New Dictionary(Of String, List(Of clsInfoFieldMdb))(New ndGen.clsCaseInsensitiveEqualityComparer)
                For Each dr As DataRow In dt.Rows
                    ' t is kept as Object, and the <> comparison with curTableName converts it to
                    ' a String at run time.
                    Dim t = dr("TABLE_NAME")
                    If Not IsNothing(tableNames) AndAlso Not tableNames.Contains(CStr(t)) Then Continue For
                    If t <> curTableName Then
                        curTableName = CStr(t)
                        lst.Add(CStr(t), New List(Of clsInfoFieldMdb))
                        ' ndTable throws when the rows name a table missing from the cached list;
                        ' the filter above only guards full loads.
                        curTable = ndTable(CStr(t))
                    End If
                    lst(curTableName).Add(New clsInfoFieldMdb(curTable, _
                                CStr(dr("COLUMN_NAME")), _
                                dr("COLUMN_DEFAULT"), _
                                CInt(dr("ORDINAL_POSITION")), _
                                CBool(dr("IS_NULLABLE")), _
                                CInt(nvl(dr("NUMERIC_PRECISION"), -1)), _
                                CInt(nvl(dr("NUMERIC_SCALE"), -1)), _
                                CInt(nvl(dr("CHARACTER_MAXIMUM_LENGTH"), -1)), _
                                CStr(dr("DATA_TYPE")) _
                            )
                    )
                Next
                ' Only tables with column rows receive a _fields array; the rest stay Nothing and
                ' are loaded again on their next read.
                For Each kvp As KeyValuePair(Of String, List(Of clsInfoFieldMdb)) In lst
                    ndTable(kvp.Key)._fields = kvp.Value.ToArray
                Next

            End Sub

            ''' <summary>
            ''' Typed view; the cast holds because ndLoadTablesInfo allocates a clsInfoTableMdb
            ''' array.
            ''' </summary>
            Public Overloads ReadOnly Property ndTables() As clsInfoTableMdb()
                Get
                    Return CType(MyBase.ndTables, clsInfoTableMdb())
                End Get
            End Property

            Default Public Overloads ReadOnly Property ndTable(ByVal tableName As String) As clsInfoTableMdb
                Get
                    Return CType(MyBase.ndTable(tableName), clsInfoTableMdb)
                End Get
            End Property

        End Class

    End Class

#End Region

End Module
