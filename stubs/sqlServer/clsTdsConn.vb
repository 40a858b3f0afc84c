' Stand-in for the local SQL Server: one TDS connection (prelogin, login, batch, RPC sp_executesql, transactions)
Imports System.Globalization

Public Class clsTdsConn

    Private Shared ReadOnly _enc As Encoding = Encoding.GetEncoding(1252)
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly _coll() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private _cl As TcpClient
    Private _st As NetworkStream
    Private _folder As String
    Private _db As clsSqlite
    Private _ms As New MemoryStream
    Private _w As New BinaryWriter(_ms)
    Private _tran As Long

    Public Sub New(ByVal cl As TcpClient, ByVal folder As String)
        _cl = cl
        ' header and payload go in separate writes: no Nagle delay
        _cl.NoDelay = True
        _st = cl.GetStream
        _folder = folder
    End Sub

    Public Sub ndRun()
        Try
            Do
                Dim type As Integer
                Dim d = ndReadMsg(type)
                If d Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : ndPreLogin()
                    Case &H10 : ndLogin(d)
                    Case 1 : ndExec(Encoding.Unicode.GetString(d, ndHeaders(d), d.Length - ndHeaders(d)), Nothing, False)
                    Case 3 : ndRpc(d)
                    Case 14 : ndTranReq(d)
                    ' An attention only gets a DONE with the attention flag set. Each request runs
                    ' to completion before the next message is read, so there is nothing to
                    ' cancel, whereas SQL Server stops the running request.
                    Case 6 : ndDone(&HFD, &H20, 0, 0)
                End Select
                ndSend()
            Loop
        Catch ex As Exception
            If Not (TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException) Then Console.Error.WriteLine(ex)
        Finally
            If _db IsNot Nothing Then _db.ndClose()
            _cl.Close()
        End Try
    End Sub

#Region " Packets "

    Private Function ndReadMsg(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream
        Dim h(7) As Byte
        Do
            If Not ndReadFull(h) Then Return Nothing
            type = h(0)
            Dim b(h(2) * 256 + h(3) - 9) As Byte
            If Not ndReadFull(b) Then Return Nothing
            ms.Write(b, 0, b.Length)
        Loop Until (h(1) And 1) <> 0
        Return ms.ToArray
    End Function

    Private Function ndReadFull(ByVal b() As Byte) As Boolean
        Dim pos As Integer = 0
        While pos < b.Length
            Dim n = _st.Read(b, pos, b.Length - pos)
            If n <= 0 Then Return False
            pos += n
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends the reply built in _ms as type 4 packets of at most 4096 bytes.
    ''' </summary>
    Private Sub ndSend()
        Dim d = _ms.ToArray
        _ms.SetLength(0)
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n = Math.Min(4088, d.Length - pos)
            ' The SPID bytes are always 0, and packets are always cut at 4096 bytes whatever size
            ' the login answer announced. SQL Server puts the session id there and uses the
            ' negotiated size.
            Dim h() As Byte = {4, CByte(If(pos + n >= d.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            _st.Write(h, 0, 8)
            _st.Write(d, pos, n)
            pos += n
            id += 1
        Loop While pos < d.Length
    End Sub

    ''' <summary>
    ''' Length of ALL_HEADERS at the start of batch, RPC and transaction requests.
    ''' </summary>
    Private Shared Function ndHeaders(ByVal d() As Byte) As Integer
        Return BitConverter.ToInt32(d, 0)
    End Function

#End Region

#Region " Tokens "

    Private Shared Function ndBuf() As BinaryWriter
        Return New BinaryWriter(New MemoryStream)
    End Function

    Private Sub ndToken(ByVal tok As Byte, ByVal b As BinaryWriter)
        Dim d = CType(b.BaseStream, MemoryStream).ToArray
        _w.Write(tok)
        _w.Write(CUShort(d.Length))
        _w.Write(d)
    End Sub

    Private Shared Sub ndBVar(ByVal b As BinaryWriter, ByVal s As String)
        b.Write(CByte(s.Length))
        b.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub ndEnv(ByVal type As Byte, ByVal nv() As Byte, ByVal ov() As Byte, Optional ByVal str As Boolean = False)
        Dim b = ndBuf()
        b.Write(type)
        b.Write(CByte(If(str, nv.Length \ 2, nv.Length)))
        b.Write(nv)
        b.Write(CByte(If(str, ov.Length \ 2, ov.Length)))
        b.Write(ov)
        ndToken(&HE3, b)
    End Sub

    Private Sub ndDone(ByVal tok As Byte, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
        _w.Write(tok)
        _w.Write(CUShort(status))
        _w.Write(CUShort(curCmd))
        _w.Write(count)
    End Sub

    Private Sub ndError(ByVal msg As String)
        Dim b = ndBuf()
        b.Write(50000)
        b.Write(CByte(1))
        b.Write(CByte(16))
        b.Write(CUShort(msg.Length))
        b.Write(Encoding.Unicode.GetBytes(msg))
        ndBVar(b, "sqlServer")
        ndBVar(b, "")
        b.Write(1)
        ndToken(&HAA, b)
    End Sub

#End Region

    Private Sub ndPreLogin()
        ' VERSION 9.0.5000, ENCRYPTION not supported, INSTOPT, THREADID empty, MARS off
        _w.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                             9, 0, &H13, &H88, 0, 0, 2, 0, 0})
    End Sub

    Private Sub ndLogin(ByVal d() As Byte)
        Dim pkt = BitConverter.ToInt32(d, 8)
        ' Only the packet size and the database name are read from LOGIN7. User name and password
        ' are never checked, so any login succeeds, unlike SQL Server.
        _db = New clsSqlite(_folder, Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2))
        ndEnv(1, Encoding.Unicode.GetBytes(_db.ndDbName), Encoding.Unicode.GetBytes("master"), True)
        ndEnv(7, _coll, New Byte() {})
        ' LOGINACK: TDS 7.4, SQL Server 9.0.5000
        Dim b = ndBuf()
        b.Write(CByte(1))
        b.Write(New Byte() {&H74, 0, 0, 4})
        ndBVar(b, "Microsoft SQL Server")
        b.Write(New Byte() {9, 0, &H13, &H88})
        ndToken(&HAD, b)
        ndEnv(4, Encoding.Unicode.GetBytes(CStr(If(pkt > 0, pkt, 4096))), Encoding.Unicode.GetBytes("4096"), True)
        ndDone(&HFD, 0, 0, 0)
    End Sub

    Private Sub ndTranReq(ByVal d() As Byte)
        Dim req = BitConverter.ToUInt16(d, ndHeaders(d))
        Try
            Select Case req
                Case 5
                    _db.ndRun("BEGIN IMMEDIATE")
                    _tran += 1
                    ndEnv(8, BitConverter.GetBytes(_tran), New Byte() {})
                Case 7, 8
                    _db.ndRun(If(req = 7, "COMMIT", "ROLLBACK"))
                    ndEnv(CByte(If(req = 7, 9, 10)), New Byte() {}, BitConverter.GetBytes(_tran))
                Case Else
                    ' Only begin, commit and rollback are served. A save-transaction request,
                    ' which SQL Server accepts, gets an error here.
                    Throw New Exception("Richiesta di transazione non supportata: " & req)
            End Select
            ndDone(&HFD, 0, 0, 0)
        Catch ex As Exception
            ndError(ex.Message)
            ndDone(&HFD, 2, 0, 0)
        End Try
    End Sub

    Private Sub ndRpc(ByVal d() As Byte)
        Dim rd As New BinaryReader(New MemoryStream(d))
        rd.BaseStream.Position = ndHeaders(d)
        Dim n = rd.ReadUInt16()
        Dim proc = If(n = &HFFFF, CStr(rd.ReadUInt16()), Encoding.Unicode.GetString(rd.ReadBytes(n * 2)))
        rd.ReadUInt16()
        Dim vals As New List(Of KeyValuePair(Of String, Object))
        While rd.BaseStream.Position < d.Length
            Dim name = Encoding.Unicode.GetString(rd.ReadBytes(rd.ReadByte() * 2))
            rd.ReadByte()
            vals.Add(New KeyValuePair(Of String, Object)(name, ndParam(rd)))
        End While
        ' Only sp_executesql, called by id 10 or by name, is run. Any other procedure gets an
        ' error, where SQL Server would execute it.
        If proc <> "10" AndAlso Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ndError("Procedura non supportata: " & proc)
            ndDone(&HFE, 2, 0, 0)
            Return
        End If
        ' sp_executesql: statement, declarations, then the values
        Dim pars As New Dictionary(Of String, Object)
        For i As Integer = 2 To vals.Count - 1
            pars(vals(i).Key) = vals(i).Value
        Next
        ndExec(CStr(vals(0).Value), pars, True)
    End Sub

    ''' <summary>
    ''' Reads one RPC parameter (TYPE_INFO and value) as a value for SQLite.
    ''' </summary>
    Private Function ndParam(ByVal rd As BinaryReader) As Object
        Dim t = rd.ReadByte()
        Dim b() As Byte
        Select Case t
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H6A, &H6C
                rd.ReadByte()
                Dim sc As Integer = 0
                If t = &H6A OrElse t = &H6C Then
                    rd.ReadByte()
                    sc = rd.ReadByte()
                End If
                b = rd.ReadBytes(rd.ReadByte())
                If b.Length = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26 : Return If(b.Length = 1, b(0), If(b.Length = 2, BitConverter.ToInt16(b, 0), If(b.Length = 4, BitConverter.ToInt32(b, 0), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return CLng(b(0))
                    Case &H6D : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : Return If(b.Length = 4, BitConverter.ToInt32(b, 0), CLng(BitConverter.ToInt32(b, 0)) << 32 Or BitConverter.ToUInt32(b, 4)) / 10000.0
                    Case &H24 : Return New Guid(b).ToString
                    Case &H6F
                        Dim dt = If(b.Length = 4, New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)),
                                    New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToInt32(b, 4) / 0.3)))
                        Return dt.ToString(clsSqlite.DATE_FMT, CultureInfo.InvariantCulture)
                    Case Else
                        ReDim Preserve b(16)
                        ' Decimal, numeric and money parameters become Double, so digits beyond
                        ' double precision are lost, while SQL Server keeps them exact.
                        Return CDbl(New Decimal(BitConverter.ToInt32(b, 1), BitConverter.ToInt32(b, 5), BitConverter.ToInt32(b, 9), b(0) = 0, CByte(sc)))
                End Select
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD, &H23, &H63, &H22
                Dim isLong = t = &H23 OrElse t = &H63 OrElse t = &H22
                Dim max As Integer = If(isLong, rd.ReadInt32(), rd.ReadUInt16())
                If t <> &HA5 AndAlso t <> &HAD AndAlso t <> &H22 Then rd.ReadBytes(5)
                If Not isLong AndAlso max = &HFFFF Then
                    ' PLP: total length, chunks, zero terminator
                    If rd.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim n = rd.ReadInt32()
                        If n = 0 Then Exit Do
                        ms.Write(rd.ReadBytes(n), 0, n)
                    Loop
                    b = ms.ToArray
                Else
                    Dim n As Integer = If(isLong, rd.ReadInt32(), rd.ReadUInt16())
                    If n = If(isLong, -1, &HFFFF) Then Return DBNull.Value
                    b = rd.ReadBytes(n)
                End If
                Select Case t
                    Case &HA5, &HAD, &H22 : Return b
                    Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(b)
                    Case Else : Return _enc.GetString(b)
                End Select
        End Select
        ' Date, time, datetime2 and other unlisted types end here. The exception leaves ndRun's
        ' loop and closes the connection, where SQL Server would answer with an error and keep the
        ' session.
        Throw New Exception("Tipo di parametro non supportato: " & t)
    End Function

    Private Sub ndExec(ByVal sql As String, ByVal pars As Dictionary(Of String, Object), ByVal rpc As Boolean)
        Dim lst As New List(Of clsSqlite.clsRes)
        Dim err As String = Nothing
        Try
            _db.ndExecute(sql, pars, lst)
        Catch ex As Exception
            err = ex.Message
        End Try
        For Each r In lst
            If r.Cols IsNot Nothing Then ndResult(r)
            ' Statements without a result set report command 0, where SQL Server gives each
            ' statement's own command code.
            ndDone(CByte(If(rpc, &HFF, &HFD)), 1 Or If(r.Count >= 0, &H10, 0), If(r.Cols Is Nothing, 0, &HC1), Math.Max(r.Count, 0))
        Next
        If err IsNot Nothing Then ndError(err)
        If rpc Then
            _w.Write(CByte(&H79))
            _w.Write(0)
        End If
        ndDone(CByte(If(rpc, &HFE, &HFD)), If(err Is Nothing, 0, 2), 0, 0)
    End Sub

    ''' <summary>
    ''' TDS type of a declared type: {token, length (-1 = PLP), precision, scale, fixed-length token}.
    ''' </summary>
    Private Shared Function ndTds(ByVal type As String) As Integer()
        Dim i = clsSqlite.ndTypeInfo(type)
        Dim len As Integer = If(IsDBNull(i(1)), 0, CInt(i(1)))
        Select Case CStr(i(0))
            Case "tinyint" : Return {&H26, 1, 0, 0, 0}
            Case "smallint" : Return {&H26, 2, 0, 0, 0}
            Case "int" : Return {&H26, 4, 0, 0, 0}
            Case "bigint" : Return {&H26, 8, 0, 0, 0}
            Case "bit" : Return {&H68, 1, 0, 0, 0}
            Case "float" : Return {&H6D, 8, 0, 0, 0}
            Case "real" : Return {&H6D, 4, 0, 0, 0}
            ' Date and smalldatetime go out as 8-byte datetime, and smallmoney as 8-byte money.
            ' SQL Server sends date as its own 3-byte type and the other two in 4 bytes.
            Case "datetime", "smalldatetime", "date" : Return {&H6F, 8, 0, 0, 0}
            Case "decimal", "numeric" : Return {&H6A, 17, CInt(i(3)), CInt(i(5)), 0}
            Case "money", "smallmoney" : Return {&H6E, 8, 0, 0, 0}
            Case "uniqueidentifier" : Return {&H24, 16, 0, 0, 0}
            Case "char" : Return {&HAF, len, 0, 0, 0}
            ' Text and image map to varchar(max) and varbinary(max), and unlisted types fall to
            ' nvarchar, while SQL Server sends text and image as their own legacy types.
            Case "varchar", "text" : Return {&HA7, If(len > 8000 Or len < 0, -1, len), 0, 0, 0}
            Case "nchar" : Return {&HEF, len * 2, 0, 0, 0}
            Case "binary" : Return {&HAD, len, 0, 0, 0}
            Case "varbinary", "image" : Return {&HA5, If(len > 8000 Or len < 0, -1, len), 0, 0, 0}
            Case Else : Return {&HE7, If(len > 4000 Or len <= 0, -1, len * 2), 0, 0, 0}
        End Select
    End Function

    ''' <summary>
    ''' COLMETADATA, browse info (TABNAME, COLINFO) under NO_BROWSETABLE, rows unless FMTONLY.
    ''' </summary>
    Private Sub ndResult(ByVal r As clsSqlite.clsRes)
        Dim tds As New List(Of Integer())
        _w.Write(CByte(&H81))
        _w.Write(CUShort(r.Cols.Count))
        For Each c In r.Cols
            Dim t = ndTds(c.Type)
            tds.Add(t)
            _w.Write(0)
            _w.Write(CUShort(If(c.Nullable, 1, 0) Or If(c.Table <> "", 8, 0)))
            ' NOT NULL columns go as fixed-length types, as SQL Server sends them
            If Not c.Nullable Then
                Select Case t(0)
                    Case &H26 : t(4) = If(t(1) = 1, &H30, If(t(1) = 2, &H34, If(t(1) = 4, &H38, &H7F)))
                    Case &H68 : t(4) = &H32
                    Case &H6D : t(4) = If(t(1) = 4, &H3B, &H3E)
                    Case &H6F : t(4) = &H3D
                    Case &H6E : t(4) = &H3C
                End Select
            End If
            _w.Write(CByte(If(t(4) <> 0, t(4), t(0))))
            Select Case If(t(4) <> 0, 0, t(0))
                Case 0
                Case &H6A
                    _w.Write(New Byte() {17, CByte(t(2)), CByte(t(3))})
                Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                    _w.Write(CUShort(If(t(1) < 0, &HFFFF, t(1))))
                    If t(0) <> &HA5 AndAlso t(0) <> &HAD Then _w.Write(_coll)
                Case Else
                    _w.Write(CByte(t(1)))
            End Select
            ndBVar(_w, c.Name)
        Next
        If r.Browse Then ndBrowseInfo(r.Cols)
        If r.FmtOnly Then Return
        For Each row In r.Rows
            _w.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                ndValue(tds(i), row(i))
            Next
        Next
    End Sub

    Private Sub ndBrowseInfo(ByVal cols As List(Of clsSqlite.clsCol))
        Dim tabs As New List(Of String)
        Dim b = ndBuf()
        For Each c In cols
            If c.Table <> "" AndAlso Not tabs.Contains(c.Table) Then
                tabs.Add(c.Table)
                b.Write(CByte(1))
                b.Write(CUShort(c.Table.Length))
                b.Write(Encoding.Unicode.GetBytes(c.Table))
            End If
        Next
        ndToken(&HA4, b)
        b = ndBuf()
        For i As Integer = 0 To cols.Count - 1
            Dim c = cols(i)
            Dim diff = c.Table <> "" AndAlso c.BaseName <> c.Name
            b.Write(CByte(i + 1))
            b.Write(CByte(tabs.IndexOf(c.Table) + 1))
            ' 4 expression, 8 key, &H20 different name
            b.Write(CByte(If(c.Table = "", 4, 0) Or If(c.IsKey, 8, 0) Or If(diff, &H20, 0)))
            If diff Then ndBVar(b, c.BaseName)
        Next
        ndToken(&HA5, b)
    End Sub

    Private Sub ndValue(ByVal t() As Integer, ByVal v As Object)
        Dim nul = v Is Nothing OrElse IsDBNull(v)
        Dim b() As Byte = Nothing
        Select Case t(0)
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                If Not nul Then
                    If t(0) = &HA5 OrElse t(0) = &HAD Then
                        b = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(CStr(v)))
                    Else
                        b = If(t(0) = &HE7 OrElse t(0) = &HEF, Encoding.Unicode, _enc).GetBytes(CStr(v))
                    End If
                End If
                If t(1) >= 0 Then
                    _w.Write(CUShort(If(nul, &HFFFF, b.Length)))
                    If Not nul Then _w.Write(b)
                ElseIf nul Then
                    _w.Write(ULong.MaxValue)
                Else
                    ' PLP: total length, one chunk, terminator
                    _w.Write(CULng(b.Length))
                    If b.Length > 0 Then
                        _w.Write(b.Length)
                        _w.Write(b)
                    End If
                    _w.Write(0)
                End If
                Return
        End Select
        If nul Then
            _w.Write(CByte(0))
            Return
        End If
        Select Case t(0)
            Case &H26 : b = BitConverter.GetBytes(Convert.ToInt64(v))
            Case &H68 : b = New Byte() {CByte(If(Convert.ToBoolean(v), 1, 0))}
            Case &H6D : b = If(t(1) = 4, BitConverter.GetBytes(Convert.ToSingle(v)), BitConverter.GetBytes(Convert.ToDouble(v)))
            Case &H24 : b = If(TypeOf v Is Guid, CType(v, Guid), New Guid(CStr(v))).ToByteArray
            Case &H6E
                Dim m = CLng(Convert.ToDecimal(v) * 10000)
                b = BitConverter.GetBytes(CInt(m >> 32)).Concat(BitConverter.GetBytes(CUInt(m And &HFFFFFFFFL))).ToArray
            Case &H6F
                Dim d As Date = If(TypeOf v Is String, Date.Parse(CStr(v), CultureInfo.InvariantCulture), CDate(v))
                b = BitConverter.GetBytes(CInt((d.Date - New Date(1900, 1, 1)).TotalDays)).Concat(BitConverter.GetBytes(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))).ToArray
            Case &H6A
                Dim dv = Decimal.Round(Convert.ToDecimal(v), t(3))
                Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(dv) * CDec(Math.Pow(10, t(3)))))
                b = New Byte() {CByte(If(dv < 0, 0, 1))}.Concat(BitConverter.GetBytes(bits(0))).Concat(BitConverter.GetBytes(bits(1))).Concat(BitConverter.GetBytes(bits(2))).Concat(BitConverter.GetBytes(0)).ToArray
        End Select
        If t(4) = 0 Then _w.Write(CByte(t(1)))
        _w.Write(b, 0, t(1))
    End Sub

End Class
