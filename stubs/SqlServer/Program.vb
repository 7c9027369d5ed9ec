' SqlServer stub: a stand-in for SQL Server for tests of DiagramControl. It speaks the part of
' TDS (MS-TDS: PRELOGIN, LOGIN7, SQL batches, sp_executesql RPC, result sets, browse-mode key
' info) that System.Data.SqlClient uses, and hands the SQL to SQLite (Microsoft.Data.Sqlite),
' which does the real work on a database file.
' Usage: dotnet SqlServer.dll <port> <database file> <schema.sql>
Module Program
    Public Db As SqliteConnection
    Public DbLock As New Object()

    Sub Main(args As String())
        Dim port = Integer.Parse(args(0))
        Dim isNew = Not File.Exists(args(1))
        Db = New SqliteConnection("Data Source=" & args(1) & ";Pooling=False")
        Db.Open()
        If isNew Then
            Try
                Using cmd = Db.CreateCommand()
                    cmd.CommandText = TranslateSchema(File.ReadAllText(args(2)))
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                Db.Close()
                File.Delete(args(1))
                Throw
            End Try
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        AddHandler AppDomain.CurrentDomain.ProcessExit,
            Sub()
                listener.Stop()
                SyncLock DbLock
                    Db.Close()
                End SyncLock
            End Sub
        Console.WriteLine("listening on " & port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient
            Try
                client = listener.AcceptTcpClient()
            Catch
                Exit Do
            End Try
            ' Each connection gets its own thread, but every statement runs under DbLock on the
            ' single SQLite connection, so sessions execute strictly one at a time, unlike SQL
            ' Server, which runs sessions concurrently.
            Dim t As New Thread(Sub() Call New Session(client).Run())
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' The few T-SQL words of the schema that SQLite does not take as written.
    Function TranslateSchema(sql As String) As String
        sql = Regex.Replace(sql, "^\s*GO\s*$", "", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+(NOT\s+NULL\s+)?PRIMARY\s+KEY",
                            "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\(\s*max\s*\)", "", RegexOptions.IgnoreCase)
    End Function
End Module

' Little-endian writer for TDS token streams.
Class Tds
    Public M As New MemoryStream()
    Sub B(v As Integer)
        M.WriteByte(CByte(v And 255))
    End Sub
    Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Sub U32(v As Long)
        U16(CInt(v And &HFFFF)) : U16(CInt((v >> 16) And &HFFFF))
    End Sub
    Sub U64(v As Long)
        U32(v And &HFFFFFFFFL) : U32(v >> 32)
    End Sub
    Sub Bytes(d As Byte())
        M.Write(d, 0, d.Length)
    End Sub
    Sub BVar(s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub USVar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    ' A token whose body is preceded by a USHORT length.
    Sub Token(type As Integer, body As Tds)
        B(type) : U16(CInt(body.M.Length)) : Bytes(body.M.ToArray())
    End Sub
    Sub Done(type As Integer, status As Integer, curCmd As Integer, count As Long)
        B(type) : U16(status) : U16(curCmd) : U64(count)
    End Sub
End Class

' One client connection.
Class Session
    Const DoneMore = &H1, DoneError = &H2, DoneCount = &H10, DoneAttn = &H20
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H0}  ' Latin1_General_CI_AS
    Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ReadOnly client As TcpClient
    Private s As NetworkStream
    Private packetSize As Integer = 4096
    Private fmtOnly As Boolean
    Private browse As Boolean

    Sub New(c As TcpClient)
        client = c
    End Sub

    Sub Run()
        Try
            Using client
                s = client.GetStream()
                Do
                    Dim type As Byte, status As Byte
                    Dim msg = ReadMessage(type, status)
                    If msg Is Nothing Then Exit Do
                    If (status And &H8) <> 0 Then fmtOnly = False : browse = False  ' reset connection
                    Select Case type
                        Case &H12 : Send(PreLogin())
                        Case &H10 : Send(Login(msg))
                        Case &H1 : Send(Batch(msg))
                        Case &H3 : Send(Rpc(msg))
                        Case &H6
                            Dim t As New Tds()
                            t.Done(&HFD, DoneAttn, 0, 0)
                            Send(t)
                        ' Other request types, such as bulk load or transaction manager requests,
                        ' get an error reply here, whereas SQL Server serves them.
                        Case Else : Send(Failure("Request type " & type & " is not supported.", False))
                    End Select
                Loop
            End Using
        Catch ex As Exception
            ' A broken or malformed connection ends only this connection.
        End Try
    End Sub

    ' Reads packets up to the one marked end of message and returns their joined payload.
    Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim hdr(7) As Byte
        Do
            If Not ReadFull(hdr, 8) Then Return Nothing
            type = hdr(0) : status = hdr(1)
            Dim n = CInt(hdr(2)) * 256 + hdr(3) - 8
            Dim body(Math.Max(n, 0) - 1) As Byte
            If Not ReadFull(body, body.Length) Then Return Nothing
            ms.Write(body, 0, body.Length)
        Loop Until (hdr(1) And 1) <> 0
        Return ms.ToArray()
    End Function

    Function ReadFull(buf As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim r = s.Read(buf, got, n - got)
            If r <= 0 Then Return False
            got += r
        End While
        Return True
    End Function

    ' Sends a reply (packet type 4), split into packets of the negotiated size.
    Sub Send(t As Tds)
        Dim data = t.M.ToArray()
        Dim pos = 0, id = 1, last = False
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = 4 : pkt(1) = If(last, 1, 0)
            pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And 255)
            pkt(6) = CByte(id And 255)
            Buffer.BlockCopy(data, pos, pkt, 8, n)
            s.Write(pkt, 0, pkt.Length)
            pos += n : id += 1
        Loop Until last
    End Sub

    ' PRELOGIN answer: version, encryption not supported, instance OK, no MARS.
    Function PreLogin() As Tds
        Dim t As New Tds()
        Dim opts = {0, 1, 2, 4}, lens = {6, 1, 1, 1}
        Dim off = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            t.B(opts(i)) : t.B(off >> 8) : t.B(off) : t.B(0) : t.B(lens(i))
            off += lens(i)
        Next
        t.B(&HFF)
        t.Bytes({15, 0, 7, 208, 0, 0})
        t.B(2) : t.B(0) : t.B(0)
        Return t
    End Function

    ' LOGIN7: any user is accepted. Answers database, collation and packet size, then LOGINACK.
    Function Login(msg As Byte()) As Tds
        ' The login name and password fields are never read, so no credentials are checked, unlike
        ' SQL Server, which rejects a login it does not know.
        Dim tdsVersion = BitConverter.ToUInt32(msg, 4)
        Dim size = CInt(BitConverter.ToUInt32(msg, 8))
        Dim dbName = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70) * 2)
        If dbName = "" Then dbName = "master"
        Dim t As New Tds(), e As New Tds()
        e.B(1) : e.BVar(dbName) : e.BVar("master")
        t.Token(&HE3, e)
        e = New Tds() : e.B(7) : e.B(5) : e.Bytes(Collation) : e.B(0)
        t.Token(&HE3, e)
        Dim old = packetSize
        If size >= 512 AndAlso size <= 32767 Then packetSize = size
        e = New Tds() : e.B(4) : e.BVar(packetSize.ToString()) : e.BVar(old.ToString())
        t.Token(&HE3, e)
        e = New Tds() : e.B(1)
        e.B(CInt(tdsVersion >> 24)) : e.B(CInt(tdsVersion >> 16)) : e.B(CInt(tdsVersion >> 8)) : e.B(CInt(tdsVersion))
        e.BVar("Microsoft SQL Server") : e.Bytes({15, 0, 7, 208})
        t.Token(&HAD, e)
        t.Done(&HFD, 0, 0, 0)
        Return t
    End Function

    ' SQL batch: ALL_HEADERS, then the UCS-2 text.
    Function Batch(msg As Byte()) As Tds
        Dim skip = CInt(BitConverter.ToUInt32(msg, 0))
        Return Execute(Encoding.Unicode.GetString(msg, skip, msg.Length - skip), Nothing, False)
    End Function

    ' RPC: only sp_executesql (by id 10 or by name): statement, declarations, then the values.
    Function Rpc(msg As Byte()) As Tds
        Dim pos = CInt(BitConverter.ToUInt32(msg, 0))
        Dim nameLen = BitConverter.ToUInt16(msg, pos) : pos += 2
        Dim isExec As Boolean
        If nameLen = &HFFFF Then
            isExec = BitConverter.ToUInt16(msg, pos) = 10 : pos += 2
        Else
            isExec = Encoding.Unicode.GetString(msg, pos, nameLen * 2).ToLowerInvariant().EndsWith("sp_executesql")
            pos += nameLen * 2
        End If
        ' Any other procedure call fails here, unlike SQL Server, which runs any stored procedure
        ' by name or by id.
        If Not isExec Then Return Failure("Only sp_executesql is supported.", True)
        pos += 2  ' option flags
        Dim values As New List(Of Object)()
        Dim pars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Try
            While pos < msg.Length AndAlso msg(pos) <> &H80 AndAlso msg(pos) <> &HFF
                Dim n = msg(pos)
                Dim name = Encoding.Unicode.GetString(msg, pos + 1, n * 2)
                pos += 1 + n * 2 + 1  ' name, status flags
                Dim v = ReadValue(msg, pos)
                If values.Count >= 2 Then pars(name) = v
                values.Add(v)
            End While
        Catch ex As Exception
            Return Failure(ex.Message, True)
        End Try
        Return Execute(CStr(values(0)), pars, True)
    End Function

    ' One parameter value: TYPE_INFO, then the value. DBNull for NULL.
    Function ReadValue(m As Byte(), ByRef pos As Integer) As Object
        Dim type = m(pos) : pos += 1
        Dim n As Integer
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24  ' INTN, BITN, FLTN, DATETIMEN, GUID
                n = m(pos + 1) : pos += 2
                If n = 0 Then Return DBNull.Value
                pos += n
                Dim p = pos - n
                Select Case type
                    Case &H26
                        Select Case n
                            Case 1 : Return CLng(m(p))
                            Case 2 : Return CLng(BitConverter.ToInt16(m, p))
                            Case 4 : Return CLng(BitConverter.ToInt32(m, p))
                            Case Else : Return BitConverter.ToInt64(m, p)
                        End Select
                    Case &H68 : Return If(m(p) <> 0, 1L, 0L)
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(m, p)), BitConverter.ToDouble(m, p))
                    Case &H24 : Return New Guid(Slice(m, p, 16)).ToString().ToUpperInvariant()
                    Case Else
                        If n = 4 Then Return DateText(New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(m, p)).AddMinutes(BitConverter.ToUInt16(m, p + 2)))
                        Return DateText(New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(m, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, p + 4) * 10.0 / 3)))
                End Select
            Case &H28, &H2A  ' DATEN, DATETIME2N
                Dim scale = 0
                If type = &H2A Then scale = m(pos) : pos += 1
                n = m(pos) : pos += 1
                If n = 0 Then Return DBNull.Value
                Dim timeUnits As Long = 0
                For i = n - 4 To 0 Step -1
                    timeUnits = timeUnits * 256 + m(pos + i)
                Next
                Dim days = m(pos + n - 3) + m(pos + n - 2) * 256 + m(pos + n - 1) * 65536
                pos += n
                Return DateText(New DateTime(1, 1, 1).AddDays(days).AddTicks(timeUnits * CLng(10 ^ (7 - scale))))
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD  ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim maxLen = BitConverter.ToUInt16(m, pos) : pos += 2
                Dim isText = type <> &HA5 AndAlso type <> &HAD
                If isText Then pos += 5
                Dim data As Byte()
                If maxLen = &HFFFF Then
                    data = ReadPlp(m, pos)
                Else
                    n = BitConverter.ToUInt16(m, pos) : pos += 2
                    If n = &HFFFF Then Return DBNull.Value
                    data = Slice(m, pos, n) : pos += n
                End If
                If data Is Nothing Then Return DBNull.Value
                If Not isText Then Return data
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(data), Encoding.Latin1.GetString(data))
            Case &H63, &H23, &H22  ' NTEXT, TEXT, IMAGE
                pos += 4
                If type <> &H22 Then pos += 5
                n = BitConverter.ToInt32(m, pos) : pos += 4
                If n < 0 Then Return DBNull.Value
                Dim data = Slice(m, pos, n) : pos += n
                If type = &H22 Then Return data
                Return If(type = &H63, Encoding.Unicode.GetString(data), Encoding.Latin1.GetString(data))
        End Select
        ' Parameters of types outside these cases, such as decimal, money, time or table-valued
        ' parameters, fail the call here, while SQL Server accepts them.
        Throw New Exception("Parameter type 0x" & type.ToString("X2") & " is not supported.")
    End Function

    Shared Function Slice(m As Byte(), pos As Integer, n As Integer) As Byte()
        Dim d(n - 1) As Byte
        Buffer.BlockCopy(m, pos, d, 0, n)
        Return d
    End Function

    ' PLP value: total length (all ones = NULL), then chunks up to a zero-length one.
    Function ReadPlp(m As Byte(), ByRef pos As Integer) As Byte()
        Dim total = BitConverter.ToUInt64(m, pos) : pos += 8
        If total = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = CInt(BitConverter.ToUInt32(m, pos)) : pos += 4
            If n = 0 Then Exit Do
            ms.Write(m, pos, n) : pos += n
        Loop
        Return ms.ToArray()
    End Function

    ' Datetimes are stored as text in SQLite, always in this one form so that equal values compare equal.
    Shared Function DateText(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Function Failure(text As String, inProc As Boolean) As Tds
        Dim t As New Tds()
        WriteError(t, text)
        If inProc Then t.B(&H79) : t.U32(0)
        t.Done(If(inProc, &HFE, &HFD), DoneError, 0, 0)
        Return t
    End Function

    Sub WriteError(t As Tds, text As String)
        Dim e As New Tds()
        e.U32(50000) : e.B(1) : e.B(16) : e.USVar(text) : e.BVar("SqlServerStub") : e.BVar("") : e.U32(1)
        t.Token(&HAA, e)
    End Sub

    ' Runs the statements of a batch or of sp_executesql one by one on SQLite.
    Function Execute(sql As String, pars As Dictionary(Of String, Object), inProc As Boolean) As Tds
        Dim t As New Tds()
        Dim doneType = If(inProc, &HFF, &HFD)
        Dim failed = False
        Dim saved = {fmtOnly, browse}  ' SET options inside sp_executesql end with it, as in SQL Server
        SyncLock DbLock
            Try
                For Each stmt In SplitSql(sql)
                    Dim words = stmt.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim verb = words(0).ToUpperInvariant()
                    ' Only FMTONLY and NO_BROWSETABLE change anything; any other SET statement is
                    ' skipped without effect, unlike SQL Server, which applies the option.
                    If verb = "SET" Then
                        Dim opt = If(words.Length > 2, words(1).ToUpperInvariant(), "")
                        Dim onOff = words(words.Length - 1).ToUpperInvariant() = "ON"
                        If opt = "FMTONLY" Then fmtOnly = onOff
                        If opt = "NO_BROWSETABLE" Then browse = onOff
                        Continue For
                    End If
                    If fmtOnly AndAlso verb <> "SELECT" Then Continue For
                    Using cmd = Db.CreateCommand()
                        ' The statement text goes to SQLite unchanged, so its syntax, type
                        ' affinities and comparison rules are SQLite's, not T-SQL's, and T-SQL
                        ' that SQLite cannot parse throws and stops the remaining statements of
                        ' the batch.
                        cmd.CommandText = stmt
                        If pars IsNot Nothing Then
                            For Each p As Match In Regex.Matches(stmt, "@\w+")
                                If pars.ContainsKey(p.Value) AndAlso Not cmd.Parameters.Contains(p.Value) Then
                                    cmd.Parameters.AddWithValue(p.Value, pars(p.Value))
                                End If
                            Next
                        End If
                        Using r = cmd.ExecuteReader()
                            If r.FieldCount > 0 Then
                                WriteResult(t, r, doneType)
                            Else
                                Dim curCmd = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, verb)
                                If curCmd < 0 Then
                                    t.Done(doneType, DoneMore, 0, 0)
                                Else
                                    t.Done(doneType, DoneMore Or DoneCount, &HC3 + curCmd, Math.Max(r.RecordsAffected, 0))
                                End If
                            End If
                        End Using
                    End Using
                Next
            Catch ex As Exception
                WriteError(t, ex.Message)
                failed = True
            End Try
        End SyncLock
        If inProc Then t.B(&H79) : t.U32(0) : fmtOnly = saved(0) : browse = saved(1)
        t.Done(If(inProc, &HFE, &HFD), If(failed, DoneError, 0), 0, 0)
        Return t
    End Function

    ' Splits on semicolons outside quotes and brackets; drops empty statements. The client may
    ' append "SET FMTONLY OFF" without a semicolon before it, as T-SQL allows.
    Shared Function SplitSql(sql As String) As List(Of String)
        sql = Regex.Replace(sql, "\bSET\s+(FMTONLY|NO_BROWSETABLE)\b", ";$0", RegexOptions.IgnoreCase)
        Dim list As New List(Of String)()
        Dim start = 0, close As Char = Nothing
        For i = 0 To sql.Length
            Dim c = If(i < sql.Length, sql(i), ";"c)
            If close <> Nothing Then
                If c = close Then close = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                close = c
            ElseIf c = "["c Then
                close = "]"c
            ElseIf c = ";"c Then
                Dim stmt = sql.Substring(start, Math.Min(i, sql.Length) - start).Trim()
                If stmt <> "" Then list.Add(stmt)
                start = i + 1
            End If
        Next
        Return list
    End Function

    ' A result set: COLMETADATA, under NO_BROWSETABLE also TABNAME and COLINFO, then the rows
    ' (none under FMTONLY) and DONE. Columns are int, nvarchar, datetime or varbinary(max).
    Sub WriteResult(t As Tds, r As SqliteDataReader, doneType As Integer)
        Dim n = r.FieldCount
        Dim schema = r.GetSchemaTable()
        Dim rows As New List(Of Object())()
        If Not fmtOnly Then
            While r.Read()
                Dim vals(n - 1) As Object
                r.GetValues(vals)
                rows.Add(vals)
            End While
        End If
        Dim kinds(n - 1) As Char, tables As New List(Of String)()
        Dim c As New Tds()
        c.B(&H81) : c.U16(n)
        For i = 0 To n - 1
            Dim sr = schema.Rows(i)
            Dim decl = If(TryCast(sr("DataTypeName"), String), "").ToUpperInvariant()
            Dim col = i
            Dim sample = rows.Select(Function(v) v(col)).FirstOrDefault(Function(v) Not IsDBNull(v))
            ' Each column's wire type is guessed from SQLite's declared type name, or failing that
            ' from the first non-null value, instead of coming from the column's real SQL Server
            ' type, length and precision.
            kinds(i) = If(decl.Contains("DATE") OrElse decl.Contains("TIME"), "D"c,
                       If(decl.Contains("INT") OrElse decl.Contains("BIT"), "I"c,
                       If(decl.Contains("CHAR") OrElse decl.Contains("TEXT"), "S"c,
                       If(decl.Contains("BIN") OrElse decl.Contains("BLOB") OrElse decl.Contains("IMAGE"), "B"c,
                       If(TypeOf sample Is Long, "I"c, If(TypeOf sample Is Byte(), "B"c, "S"c))))))
            Dim isKey = Flag(sr, "IsKey")
            Dim nullable = Flag(sr, "AllowDBNull") AndAlso Not isKey
            ' The client reads a column that is not nullable in the fixed-length type (int, datetime).
            If Not nullable AndAlso (kinds(i) = "I"c OrElse kinds(i) = "D"c) Then kinds(i) = Char.ToLower(kinds(i))
            c.U32(0) : c.U16(If(nullable, 1, 0) Or If(Flag(sr, "IsAutoIncrement"), &H18, &H8))
            Select Case kinds(i)
                Case "I"c : c.B(&H26) : c.B(4)
                Case "i"c : c.B(&H38)
                ' Every text column is announced as nvarchar with an 8000-byte maximum and one
                ' fixed collation, whatever length and collation it was declared with, unlike SQL
                ' Server, which sends the column's own.
                Case "S"c : c.B(&HE7) : c.U16(8000) : c.Bytes(Collation)
                Case "D"c : c.B(&H6F) : c.B(8)
                Case "d"c : c.B(&H3D)
                Case Else : c.B(&HA5) : c.U16(&HFFFF)
            End Select
            c.BVar(r.GetName(i))
        Next
        If browse Then
            Dim info As New Tds()
            For i = 0 To n - 1
                Dim sr = schema.Rows(i)
                Dim table = TryCast(sr("BaseTableName"), String), baseCol = TryCast(sr("BaseColumnName"), String)
                If String.IsNullOrEmpty(table) OrElse String.IsNullOrEmpty(baseCol) Then
                    info.B(i + 1) : info.B(0) : info.B(&H4)
                    Continue For
                End If
                If Not tables.Contains(table) Then tables.Add(table)
                Dim status = If(Flag(sr, "IsKey"), &H8, 0) Or If(baseCol <> r.GetName(i), &H20, 0)
                info.B(i + 1) : info.B(tables.IndexOf(table) + 1) : info.B(status)
                If baseCol <> r.GetName(i) Then info.BVar(baseCol)
            Next
            Dim names As New Tds()
            For Each table In tables
                names.B(1) : names.USVar(table)
            Next
            c.Token(&HA4, names)
            c.Token(&HA5, info)
        End If
        For Each vals In rows
            c.B(&HD1)
            For i = 0 To n - 1
                WriteValue(c, kinds(i), vals(i))
            Next
        Next
        c.Done(doneType, If(fmtOnly, DoneMore, DoneMore Or DoneCount), &HC1, rows.Count)
        t.Bytes(c.M.ToArray())
    End Sub

    Shared Function Flag(row As DataRow, name As String) As Boolean
        Return TypeOf row(name) Is Boolean AndAlso CBool(row(name))
    End Function

    Sub WriteValue(c As Tds, kind As Char, v As Object)
        Dim isNull = IsDBNull(v)
        Select Case kind
            Case "I"c, "i"c
                If isNull AndAlso kind = "I"c Then c.B(0) : Return
                If kind = "I"c Then c.B(4)
                c.U32(If(isNull, 0, CInt(Convert.ToInt64(v, Inv))))
            Case "S"c
                If isNull Then c.U16(&HFFFF) : Return
                Dim d = Encoding.Unicode.GetBytes(Convert.ToString(v, Inv))
                c.U16(d.Length) : c.Bytes(d)
            Case "D"c, "d"c
                If isNull AndAlso kind = "D"c Then c.B(0) : Return
                Dim d = If(isNull, New DateTime(1900, 1, 1), If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), Inv)))
                Dim ticks = CLng(Math.Round((d - d.Date).TotalMilliseconds * 0.3))
                Dim days = CLng((d.Date - New DateTime(1900, 1, 1)).TotalDays)
                If ticks >= 25920000 Then days += 1 : ticks = 0
                If kind = "D"c Then c.B(8)
                c.U32(days) : c.U32(ticks)
            Case Else
                If isNull Then c.U64(-1) : Return
                Dim d = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v, Inv)))
                c.U64(d.Length)
                If d.Length > 0 Then c.U32(d.Length) : c.Bytes(d)
                c.U32(0)
        End Select
    End Sub
End Class
