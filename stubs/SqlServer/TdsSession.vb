' Stand-in for SQL Server: one client connection speaking TDS 7.4 (pre-login without encryption,
' LOGIN7 with SQL or Windows (NTLM) authentication, SQL batches, RPC sp_executesql, transaction requests, result
' sets, row counts and errors), each statement run on SQLite.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports Microsoft.Data.Sqlite

''' <summary>
''' Serves one TDS client connection. Run reads each message and dispatches it by packet type to the
''' login, batch, RPC or transaction handlers. Each handler appends tokens to the _out buffer, and
''' Flush splits that buffer into response packets. Login must succeed before any request, because
''' it opens the SQLite connection that Batch, Rpc and TransactionRequest use. Statements are
''' translated and run on SQLite, and each result column gets a TDS type chosen from its declared
''' SQLite type or, failing that, from the values returned.
''' </summary>
Friend Class TdsSession

    Private Const PacketSize As Integer = 4096
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared NextTransaction As Long = 0

    Private ReadOnly _client As TcpClient
    Private ReadOnly _net As NetworkStream
    Private _db As SqliteConnection
    Private _tran As SqliteTransaction
    Private _tranId As Long
    Private _out As New MemoryStream
    ''' <summary>Set by SET NO_BROWSETABLE ON (the client's key-info reads): results carry their base tables and keys.</summary>
    Private _browse As Boolean

    Private Enum Kind
        Int
        Bit
        Float
        Dec
        DateTime
        Text
        Binary
    End Enum

    Private Class Column
        Public Name As String
        Public Kind As Kind
        Public Size As Integer = 4
        Public Scale As Integer = 4
    End Class

    Sub New(client As TcpClient)
        _client = client
        _net = client.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Byte
                Dim reset As Boolean = False
                Dim payload() As Byte = ReadMessage(type, reset)
                If payload Is Nothing Then Exit Do
                ' A reset-connection flag only rolls back the open transaction here, and _browse
                ' survives it; SQL Server's reset also restores the session's SET options.
                If reset Then EndTransaction(False, False)
                Select Case type
                    Case &H12 : Prelogin()
                    Case &H10 : Login(payload)
                    Case &H1 : Batch(payload)
                    Case &H3 : Rpc(payload)
                    Case &HE : TransactionRequest(payload)
                    ' An attention is only acknowledged, and nothing is cancelled, because each
                    ' earlier request has already run to completion; SQL Server stops the running
                    ' request.
                    Case &H6 : Done(&HFD, &H20, 0, 0) : Flush()
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            Try
                If _tran IsNot Nothing Then _tran.Rollback()
                If _db IsNot Nothing Then _db.Dispose()
            Catch
            End Try
            _client.Close()
        End Try
    End Sub

#Region "packets"

    Private Sub ReadExact(buf() As Byte, count As Integer)
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = _net.Read(buf, got, count - got)
            If n = 0 Then Throw New IOException("closed")
            got += n
        End While
    End Sub

    Private Function ReadMessage(ByRef type As Byte, ByRef reset As Boolean) As Byte()
        Dim ms As New MemoryStream
        Dim hdr(7) As Byte
        Do
            Try
                ReadExact(hdr, 8)
            Catch ex As IOException
                Return Nothing
            End Try
            type = hdr(0)
            If (hdr(1) And &H8) <> 0 Then reset = True
            Dim len As Integer = (CInt(hdr(2)) << 8) Or hdr(3)
            Dim body(len - 9) As Byte
            ReadExact(body, len - 8)
            ms.Write(body, 0, body.Length)
            If (hdr(1) And &H1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Flush()
        Dim data() As Byte = _out.ToArray()
        _out = New MemoryStream
        Dim pos As Integer = 0
        Dim id As Byte = 1
        Do
            Dim n As Integer = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            Dim total As Integer = n + 8
            Dim hdr() As Byte = {&H4, CByte(If(last, 1, 0)), CByte(total >> 8), CByte(total And &HFF), 0, 0, id, 0}
            _net.Write(hdr, 0, 8)
            _net.Write(data, pos, n)
            pos += n
            id = CByte((id + 1) Mod 256)
            If last Then Exit Do
        Loop
        _net.Flush()
    End Sub

    Private Sub B(ParamArray v() As Byte)
        _out.Write(v, 0, v.Length)
    End Sub

    Private Sub U16(v As Integer)
        B(CByte(v And &HFF), CByte((v >> 8) And &HFF))
    End Sub

    Private Sub U32(v As Long)
        B(BitConverter.GetBytes(CUInt(v And &HFFFFFFFFL)))
    End Sub

    Private Sub U64(v As ULong)
        B(BitConverter.GetBytes(v))
    End Sub

    Private Sub BVarChar(s As String)
        B(CByte(s.Length))
        B(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        B(token)
        U16(status)
        U16(curCmd)
        U64(CULng(Math.Max(0, count)))
    End Sub

    Private Sub EnvChange(type As Byte, newValue() As Byte, oldValue() As Byte)
        B(&HE3)
        U16(1 + 1 + newValue.Length + 1 + oldValue.Length)
        B(type)
        B(CByte(newValue.Length)) : B(newValue)
        B(CByte(oldValue.Length)) : B(oldValue)
    End Sub

    Private Sub EnvChangeText(type As Byte, newValue As String, oldValue As String)
        B(&HE3)
        U16(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
        B(type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    Private Sub ErrorToken(number As Integer, cls As Byte, message As String)
        Dim server As String = "MILEVEX"
        B(&HAA)
        U16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        U32(number)
        B(1, cls)
        U16(message.Length)
        B(Encoding.Unicode.GetBytes(message))
        BVarChar(server)
        BVarChar("")
        U32(1)
    End Sub

#End Region

#Region "login"

    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
        Dim data() As Byte = {13, 0, 15, 160, 0, 0, 2, 0, 0}
        Dim opts(,) As Integer = {{0, 0, 6}, {1, 6, 1}, {2, 7, 1}, {3, 8, 0}, {4, 8, 1}}
        Dim headLen As Integer = 5 * 5 + 1
        For k As Integer = 0 To 4
            Dim off As Integer = headLen + opts(k, 1)
            B(CByte(opts(k, 0)), CByte(off >> 8), CByte(off And &HFF), 0, CByte(opts(k, 2)))
        Next
        B(&HFF)
        B(data)
        Flush()
    End Sub

    Private Shared Function Field(p() As Byte, at As Integer) As String
        Dim off As Integer = BitConverter.ToUInt16(p, at)
        Dim len As Integer = BitConverter.ToUInt16(p, at + 2)
        If len = 0 Then Return ""
        Return Encoding.Unicode.GetString(p, off, len * 2)
    End Function

    Private Sub Login(p() As Byte)
        Dim user As String = Field(p, 40)
        Dim off As Integer = BitConverter.ToUInt16(p, 44)
        Dim len As Integer = BitConverter.ToUInt16(p, 46)
        Dim pw(len * 2 - 1) As Byte
        For k As Integer = 0 To pw.Length - 1
            Dim x As Integer = p(off + k) Xor &HA5
            pw(k) = CByte(((x And &HF) << 4) Or (x >> 4))
        Next
        Dim password As String = Encoding.Unicode.GetString(pw)
        Dim dbName As String = Field(p, 68)
        If dbName = "" Then dbName = Program.Options("database")

        Dim ok As Boolean = user.Equals(Program.Options("user"), StringComparison.OrdinalIgnoreCase) AndAlso password = Program.Options("password")
        If (p(25) And &H80) <> 0 AndAlso BitConverter.ToUInt16(p, 80) > 0 AndAlso Program.Options.ContainsKey("winuser") Then
            ' Integrated security: NTLM's CHALLENGE in an SSPI token, its AUTHENTICATE in an SSPI message.
            Dim serverChallenge(7) As Byte
            Security.Cryptography.RandomNumberGenerator.Fill(serverChallenge)
            Dim msg() As Byte = Ntlm.Challenge(p.Skip(BitConverter.ToUInt16(p, 78)).Take(BitConverter.ToUInt16(p, 80)).ToArray(), serverChallenge)
            B(&HED) : U16(msg.Length) : B(msg) : Flush()
            Dim type As Byte, reset As Boolean
            user = If(Ntlm.Authenticate(ReadMessage(type, reset), serverChallenge), "")
            ok = user <> ""
        End If
        If Not ok Then
            ErrorToken(18456, 14, "Login failed for user '" & user & "'.")
            Done(&HFD, &H2, 0, 0)
            Flush()
            Return
        End If
        ' The SQLite file comes from the options whatever database the client asked for, and the
        ' requested name is only echoed in the ENVCHANGE below; SQL Server switches to that
        ' database or fails the login.
        _db = Database.Open(Program.Options("db"))

        EnvChangeText(1, dbName, "master")
        EnvChange(7, Collation, New Byte() {})
        EnvChangeText(2, "us_english", "")
        Dim prog As String = "Microsoft SQL Server"
        B(&HAD)
        U16(1 + 4 + 1 + prog.Length * 2 + 4)
        B(1, &H74, 0, 0, &H4)
        BVarChar(prog)
        B(13, 0, 15, 160)
        ' The packet size is always 4096, whatever the client asked for in LOGIN7, where SQL
        ' Server grants the requested size.
        EnvChangeText(4, PacketSize.ToString(Inv), PacketSize.ToString(Inv))
        Done(&HFD, 0, 0, 0)
        Flush()
    End Sub

#End Region

#Region "requests"

    Private Shared Function SkipHeaders(p() As Byte) As Integer
        If p.Length < 4 Then Return 0
        Dim total As Integer = BitConverter.ToInt32(p, 0)
        If total < 4 OrElse total > p.Length Then Return 0
        Return total
    End Function

    Private Sub Batch(p() As Byte)
        Dim at As Integer = SkipHeaders(p)
        Dim sql As String = Encoding.Unicode.GetString(p, at, p.Length - at)
        Dim prms As New List(Of SqliteParameter)
        Execute(ProcedureCall(sql, prms), prms, False)
        Flush()
    End Sub

    ''' <summary>
    ''' A batch "[EXEC] name 'a', 2, ..." that calls a stored procedure of the schema becomes its
    ''' body, with the arguments bound to its parameters in order; any other batch stays as it is.
    ''' </summary>
    Private Shared Function ProcedureCall(sql As String, prms As List(Of SqliteParameter)) As String
        Dim l As List(Of TSql.Token) = TSql.Tokenize(sql).Where(Function(t) t.Kind <> TSql.TK.Ws AndAlso Not t.Is(";")).ToList()
        If l.Count > 0 AndAlso (l(0).Is("EXEC") OrElse l(0).Is("EXECUTE")) Then l.RemoveAt(0)
        Dim proc As KeyValuePair(Of List(Of String), String)
        If l.Count = 0 OrElse l(0).Kind <> TSql.TK.Ident OrElse Not TSql.Procedures.TryGetValue(l(0).Text, proc) Then Return sql
        Dim args As List(Of TSql.Token) = l.Skip(1).Where(Function(t) Not t.Is(",")).ToList()
        For k As Integer = 0 To Math.Min(args.Count, proc.Key.Count) - 1
            Dim a As String = args(k).Text
            prms.Add(New SqliteParameter(proc.Key(k), If(args(k).Kind = TSql.TK.Str, CObj(a.Substring(1, a.Length - 2).Replace("''", "'")), CObj(Double.Parse(a, Globalization.CultureInfo.InvariantCulture)))))
        Next
        Return proc.Value
    End Function

    Private Sub TransactionRequest(p() As Byte)
        Dim at As Integer = SkipHeaders(p)
        Dim req As Integer = BitConverter.ToUInt16(p, at)
        Select Case req
            Case 5 ' begin
                ' A BEGIN inside an open transaction keeps the same transaction, and a single
                ' COMMIT or ROLLBACK then ends it; SQL Server nests transactions, so only the
                ' outermost COMMIT commits.
                If _tran Is Nothing Then
                    _tran = _db.BeginTransaction()
                    _tranId = Threading.Interlocked.Increment(NextTransaction)
                End If
                EnvChange(8, BitConverter.GetBytes(_tranId), New Byte() {})
            Case 7, 8 ' commit, rollback
                EndTransaction(req = 7, True)
            ' Any other transaction manager request, such as a savepoint, does nothing but is
            ' still answered with success.
            Case Else
        End Select
        Done(&HFD, 0, 0, 0)
        Flush()
    End Sub

    Private Sub EndTransaction(commit As Boolean, tell As Boolean)
        ' A COMMIT or ROLLBACK without an open transaction succeeds silently, where SQL Server
        ' raises an error.
        If _tran Is Nothing Then Return
        If commit Then _tran.Commit() Else _tran.Rollback()
        _tran.Dispose()
        _tran = Nothing
        If tell Then EnvChange(CByte(If(commit, 9, 10)), New Byte() {}, BitConverter.GetBytes(_tranId))
    End Sub

    Private Sub Rpc(p() As Byte)
        Dim at As Integer = SkipHeaders(p)
        Dim nameLen As Integer = BitConverter.ToUInt16(p, at) : at += 2
        Dim procName As String
        If nameLen = &HFFFF Then
            Dim id As Integer = BitConverter.ToUInt16(p, at) : at += 2
            procName = If(id = 10, "sp_executesql", "proc" & id)
        Else
            procName = Encoding.Unicode.GetString(p, at, nameLen * 2) : at += nameLen * 2
        End If
        at += 2 ' option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While at < p.Length
            If p(at) = &H80 OrElse p(at) = &HFF Then Exit While
            Dim n As Integer = p(at) : at += 1
            Dim name As String = Encoding.Unicode.GetString(p, at, n * 2).ToUpperInvariant() : at += n * 2
            at += 1 ' status
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(p, at)))
        End While

        ' Only sp_executesql is run, and any other procedure name gives error 2812, though SQL
        ' Server would run it; output parameters are never sent back, because the status byte is
        ' skipped above.
        If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim sql As String = CStr(values(0).Value)
            Dim prms As New List(Of SqliteParameter)
            For k As Integer = 2 To values.Count - 1
                prms.Add(New SqliteParameter(values(k).Key, If(values(k).Value, DBNull.Value)))
            Next
            Execute(sql, prms, True)
        Else
            ErrorToken(2812, 16, "Could not find stored procedure '" & procName & "'.")
            Done(&HFF, &H2, 0, 0)
            B(&H79) : U32(-1)
            Done(&HFE, &H2, 0, 0)
        End If
        Flush()
    End Sub

    ''' <summary>Reads one RPC parameter value (TYPE_INFO then data) as a SQLite value.</summary>
    Private Shared Function ReadValue(p() As Byte, ByRef at As Integer) As Object
        Dim type As Byte = p(at) : at += 1
        Select Case type
            Case &H30, &H32 : at += 1 : Return CLng(p(at - 1))
            Case &H34 : at += 2 : Return CLng(BitConverter.ToInt16(p, at - 2))
            Case &H38 : at += 4 : Return CLng(BitConverter.ToInt32(p, at - 4))
            Case &H7F : at += 8 : Return BitConverter.ToInt64(p, at - 8)
            Case &H3E : at += 8 : Return BitConverter.ToDouble(p, at - 8)
            Case &H3B : at += 4 : Return CDbl(BitConverter.ToSingle(p, at - 4))
            Case &H3D : at += 8 : Return DateTimeValue(p, at - 8, 8)
            Case &H3C : at += 8 : Return MoneyValue(p, at - 8, 8)
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                at += 1 ' max length
                Dim len As Integer = p(at) : at += 1
                If len = 0 Then Return Nothing
                at += len
                Dim s As Integer = at - len
                Select Case type
                    Case &H26
                        Select Case len
                            Case 1 : Return CLng(p(s))
                            Case 2 : Return CLng(BitConverter.ToInt16(p, s))
                            Case 4 : Return CLng(BitConverter.ToInt32(p, s))
                            Case Else : Return BitConverter.ToInt64(p, s)
                        End Select
                    Case &H68 : Return CLng(If(p(s) <> 0, 1, 0))
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(p, s)), BitConverter.ToDouble(p, s))
                    Case &H6E : Return MoneyValue(p, s, len)
                    Case &H6F : Return DateTimeValue(p, s, len)
                    Case Else
                        Dim g(15) As Byte
                        Array.Copy(p, s, g, 0, 16)
                        Return New Guid(g).ToString().ToUpperInvariant()
                End Select
            Case &H6A, &H6C
                at += 1
                Dim scale As Integer = p(at + 1) : at += 2
                Dim len As Integer = p(at) : at += 1
                If len = 0 Then Return Nothing
                Dim mag(len - 1) As Byte
                Array.Copy(p, at + 1, mag, 0, len - 1)
                Dim v As New BigInteger(mag)
                Dim d As Double = CDbl(v) / Math.Pow(10, scale)
                If p(at) = 0 Then d = -d
                at += len
                Return d
            Case &H28, &H29, &H2A, &H2B
                Dim scale As Integer = 7
                If type <> &H28 Then scale = p(at) : at += 1
                Dim len As Integer = p(at) : at += 1
                If len = 0 Then Return Nothing
                Dim s As Integer = at
                at += len
                Dim timeLen As Integer = If(type = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim ticks As Long = 0
                For k As Integer = timeLen - 1 To 0 Step -1
                    ticks = (ticks << 8) Or p(s + k)
                Next
                ticks = CLng(ticks * Math.Pow(10, 7 - scale))
                Dim days As Integer = 0
                If type <> &H29 Then days = p(s + timeLen) Or (CInt(p(s + timeLen + 1)) << 8) Or (CInt(p(s + timeLen + 2)) << 16)
                Return New Date(1, 1, 1).AddDays(days).AddTicks(ticks).ToString(Database.DateFormat, Inv)
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim maxLen As Integer = BitConverter.ToUInt16(p, at) : at += 2
                Dim isText As Boolean = type = &HA7 OrElse type = &HAF OrElse type = &HE7 OrElse type = &HEF
                If isText Then at += 5
                Dim data() As Byte
                If maxLen = &HFFFF Then
                    Dim total As ULong = BitConverter.ToUInt64(p, at) : at += 8
                    If total = ULong.MaxValue Then Return Nothing
                    Dim ms As New MemoryStream
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(p, at) : at += 4
                        If chunk = 0 Then Exit Do
                        ms.Write(p, at, chunk) : at += chunk
                    Loop
                    data = ms.ToArray()
                Else
                    Dim len As Integer = BitConverter.ToUInt16(p, at) : at += 2
                    If len = &HFFFF Then Return Nothing
                    data = New Byte(len - 1) {}
                    Array.Copy(p, at, data, 0, len) : at += len
                End If
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(data)
                If isText Then Return Encoding.Latin1.GetString(data)
                Return data
            Case &H23, &H63, &H22
                at += 4
                If type <> &H22 Then at += 5
                Dim len As Integer = BitConverter.ToInt32(p, at) : at += 4
                If len < 0 Then Return Nothing
                Dim data(len - 1) As Byte
                Array.Copy(p, at, data, 0, len) : at += len
                If type = &H63 Then Return Encoding.Unicode.GetString(data)
                If type = &H23 Then Return Encoding.Latin1.GetString(data)
                Return data
            Case Else
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    Private Shared Function DateTimeValue(p() As Byte, s As Integer, len As Integer) As String
        Dim d As Date
        If len = 4 Then
            d = New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(p, s)).AddMinutes(BitConverter.ToUInt16(p, s + 2))
        Else
            d = New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(p, s)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(p, s + 4) * 10 / 3.0))
        End If
        Return d.ToString(Database.DateFormat, Inv)
    End Function

    Private Shared Function MoneyValue(p() As Byte, s As Integer, len As Integer) As Double
        If len = 4 Then Return BitConverter.ToInt32(p, s) / 10000.0
        Dim v As Long = (CLng(BitConverter.ToInt32(p, s)) << 32) Or BitConverter.ToUInt32(p, s + 4)
        Return v / 10000.0
    End Function

#End Region

#Region "execution"

    ''' <summary>Runs a batch statement by statement; stops at the first error.</summary>
    Private Sub Execute(sql As String, prms As List(Of SqliteParameter), inProc As Boolean)
        Dim doneToken As Byte = If(inProc, &HFF, &HFD)
        Dim statements As List(Of String)
        Try
            statements = TSql.Translate(sql)
        Catch ex As Exception
            statements = New List(Of String) From {sql}
        End Try
        Dim failed As Boolean = False
        Dim browse As Match = Regex.Match(sql, "SET\s+NO_BROWSETABLE\s+(ON|OFF)", RegexOptions.IgnoreCase)
        If browse.Success Then _browse = browse.Groups(1).Value.ToUpperInvariant() = "ON"
        For k As Integer = 0 To statements.Count - 1
            Dim last As Boolean = k = statements.Count - 1
            Dim more As Integer = If(last AndAlso Not inProc, 0, 1)
            Dim s As String = statements(k)
            Dim word As String = s.Split({" "c, "("c}, 2)(0).ToUpperInvariant()
            Try
                If word = "BEGIN" AndAlso s.ToUpperInvariant().Contains("TRAN") Then
                    If _tran Is Nothing Then
                        _tran = _db.BeginTransaction()
                        _tranId = Threading.Interlocked.Increment(NextTransaction)
                        EnvChange(8, BitConverter.GetBytes(_tranId), New Byte() {})
                    End If
                    Done(doneToken, more, 0, 0)
                    Continue For
                ElseIf word = "COMMIT" OrElse word = "ROLLBACK" Then
                    EndTransaction(word = "COMMIT", True)
                    Done(doneToken, more, 0, 0)
                    Continue For
                End If
                Using cmd As SqliteCommand = _db.CreateCommand()
                    cmd.CommandText = s
                    cmd.Transaction = _tran
                    For Each prm As SqliteParameter In prms
                        If s.IndexOf(prm.ParameterName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                            cmd.Parameters.Add(New SqliteParameter(prm.ParameterName, prm.Value))
                        End If
                    Next
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        If r.FieldCount > 0 Then
                            Dim rows As Long = SendResults(r)
                            Done(doneToken, more Or &H10, &HC1, rows)
                        Else
                            Dim n As Integer = r.RecordsAffected
                            Done(doneToken, more Or If(n >= 0, &H10, 0), &HC5, n)
                        End If
                    End Using
                End Using
            Catch ex As SqliteException
                ' Severity is always 16, the error number comes from matching the SQLite message
                ' text in ErrorNumber, and the failing statement is appended to the message, which
                ' SQL Server does not do.
                ErrorToken(ErrorNumber(ex), 16, ex.Message.Replace("SQLite Error " & ex.SqliteErrorCode & ": ", "") & " [" & s & "]")
                Done(doneToken, &H2, 0, 0)
                failed = True
                ' The first failing statement ends the batch, whereas SQL Server goes on after
                ' many statement-level errors, such as a constraint violation.
                Exit For
            End Try
        Next
        If statements.Count = 0 Then Done(doneToken, If(inProc, 1, 0), 0, 0)
        If inProc Then
            B(&H79) : U32(If(failed, -6, 0))
            Done(&HFE, If(failed, &H2, 0), 0, 0)
        End If
    End Sub

    Private Shared Function ErrorNumber(ex As SqliteException) As Integer
        Dim m As String = ex.Message
        If m.Contains("no such table") Then Return 208
        If m.Contains("no such column") Then Return 207
        If m.Contains("UNIQUE constraint") OrElse m.Contains("PRIMARY KEY") Then Return 2627
        If m.Contains("constraint") Then Return 547
        If m.Contains("syntax error") Then Return 102
        Return 50000
    End Function

    Private Function SendResults(r As SqliteDataReader) As Long
        Dim cols As New List(Of Column)
        Dim decl(r.FieldCount - 1) As String
        Dim schema As DataTable = If(_browse, r.GetSchemaTable(), Nothing)
        For c As Integer = 0 To r.FieldCount - 1
            cols.Add(New Column With {.Name = r.GetName(c)})
        Next
        Dim rows As New List(Of Object())
        While r.Read()
            If rows.Count = 0 Then
                For c As Integer = 0 To r.FieldCount - 1
                    Try
                        decl(c) = r.GetDataTypeName(c)
                    Catch
                    End Try
                Next
            End If
            Dim v(r.FieldCount - 1) As Object
            For c As Integer = 0 To r.FieldCount - 1
                v(c) = If(r.IsDBNull(c), Nothing, r.GetValue(c))
            Next
            rows.Add(v)
        End While
        For c As Integer = 0 To cols.Count - 1
            ChooseKind(cols(c), decl(c), rows.Select(Function(x) x(c)))
        Next

        B(&H81)
        U16(cols.Count)
        For Each col As Column In cols
            U32(0)
            ' Every column gets user type 0 and the same fixed flags, whatever its real
            ' nullability, unlike SQL Server's per-column metadata.
            U16(&H9)
            Select Case col.Kind
                ' Money columns go out as decimal(38, 4), date and datetime2 as datetime, and all
                ' text types as nvarchar(max) with the fixed collation, so clients see other types
                ' and lengths than SQL Server would declare.
                Case Kind.Int : B(&H26, CByte(col.Size))
                Case Kind.Bit : B(&H68, 1)
                Case Kind.Float : B(&H6D, 8)
                Case Kind.Dec : B(&H6A, 17, 38, CByte(col.Scale))
                Case Kind.DateTime : B(&H6F, 8)
                Case Kind.Text : B(&HE7) : U16(&HFFFF) : B(Collation)
                Case Kind.Binary : B(&HA5) : U16(&HFFFF)
            End Select
            BVarChar(col.Name)
        Next
        If schema IsNot Nothing Then BrowseInfo(schema)
        For Each row() As Object In rows
            B(&HD1)
            For c As Integer = 0 To cols.Count - 1
                WriteValue(cols(c), row(c))
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>TABNAME and COLINFO: the base table of each column and which columns are its key.</summary>
    Private Sub BrowseInfo(schema As DataTable)
        Dim tables As New List(Of String)
        For Each row As DataRow In schema.Rows
            Dim t As String = If(IsDBNull(row("BaseTableName")), "", CStr(row("BaseTableName")))
            If t <> "" AndAlso Not tables.Contains(t) Then tables.Add(t)
        Next
        B(&HA4)
        U16(tables.Sum(Function(t) 1 + 2 + t.Length * 2))
        For Each t As String In tables
            B(1) : U16(t.Length) : B(Encoding.Unicode.GetBytes(t))
        Next
        Dim info As New MemoryStream
        For Each row As DataRow In schema.Rows
            Dim t As String = If(IsDBNull(row("BaseTableName")), "", CStr(row("BaseTableName")))
            Dim baseName As String = If(IsDBNull(row("BaseColumnName")), "", CStr(row("BaseColumnName")))
            Dim status As Integer = If(t = "", &H4, 0)
            If t <> "" AndAlso Not IsDBNull(row("IsKey")) AndAlso CBool(row("IsKey")) Then status = status Or &H8
            Dim renamed As Boolean = t <> "" AndAlso Not baseName.Equals(CStr(row("ColumnName")), StringComparison.OrdinalIgnoreCase)
            If renamed Then status = status Or &H20
            info.WriteByte(CByte(CInt(row("ColumnOrdinal")) + 1))
            info.WriteByte(CByte(tables.IndexOf(t) + 1))
            info.WriteByte(CByte(status))
            If renamed Then
                info.WriteByte(CByte(baseName.Length))
                info.Write(Encoding.Unicode.GetBytes(baseName))
            End If
        Next
        B(&HA5) : U16(CInt(info.Length)) : B(info.ToArray())
    End Sub

    Private Shared Sub ChooseKind(col As Column, decl As String, values As IEnumerable(Of Object))
        Dim t As String = If(decl, "").ToLowerInvariant()
        Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(t, "^(\w+)\s*(?:\(\s*\d+\s*(?:,\s*(\d+))?\s*\))?")
        Dim baseType As String = If(m.Success, m.Groups(1).Value, "")
        Select Case baseType
            Case "bigint" : col.Kind = Kind.Int : col.Size = 8
            Case "int", "integer" : col.Kind = Kind.Int : col.Size = 4
            Case "smallint" : col.Kind = Kind.Int : col.Size = 2
            Case "tinyint" : col.Kind = Kind.Int : col.Size = 1
            Case "bit" : col.Kind = Kind.Bit
            Case "float", "real", "double" : col.Kind = Kind.Float
            Case "money", "smallmoney" : col.Kind = Kind.Dec : col.Scale = 4
            Case "decimal", "numeric" : col.Kind = Kind.Dec : col.Scale = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 0)
            Case "date", "datetime", "smalldatetime", "datetime2" : col.Kind = Kind.DateTime
            Case "char", "varchar", "nvarchar", "nchar", "text", "ntext", "uniqueidentifier", "xml", "sysname"
                col.Kind = Kind.Text
            Case "binary", "varbinary", "image", "blob" : col.Kind = Kind.Binary
            Case Else
                Dim present As List(Of Object) = values.Where(Function(v) v IsNot Nothing).ToList()
                If present.Count = 0 OrElse present.Any(Function(v) TypeOf v Is String) Then
                    col.Kind = Kind.Text
                ElseIf present.Any(Function(v) TypeOf v Is Byte()) Then
                    col.Kind = Kind.Binary
                ElseIf present.Any(Function(v) TypeOf v Is Double) Then
                    col.Kind = Kind.Float
                Else
                    col.Kind = Kind.Int
                    col.Size = If(present.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), 4, 8)
                End If
        End Select
    End Sub

    Private Sub WriteValue(col As Column, v As Object)
        Try
            If v IsNot Nothing Then
                Select Case col.Kind
                    Case Kind.Int
                        Dim x As Long = If(TypeOf v Is String, CLng(Double.Parse(CStr(v), Inv)), Convert.ToInt64(v, Inv))
                        B(CByte(col.Size))
                        B(BitConverter.GetBytes(x).Take(col.Size).ToArray())
                        Return
                    Case Kind.Bit
                        Dim x As Boolean
                        If TypeOf v Is String Then
                            x = CStr(v) = "1" OrElse CStr(v).Equals("true", StringComparison.OrdinalIgnoreCase)
                        Else
                            x = Convert.ToDouble(v, Inv) <> 0
                        End If
                        B(1, CByte(If(x, 1, 0)))
                        Return
                    Case Kind.Float
                        B(8) : B(BitConverter.GetBytes(Convert.ToDouble(v, Inv)))
                        Return
                    Case Kind.Dec
                        Dim d As Decimal = Convert.ToDecimal(v, Inv)
                        Dim scaled As BigInteger = New BigInteger(Math.Round(Math.Abs(d) * CDec(Math.Pow(10, col.Scale))))
                        Dim mag() As Byte = scaled.ToByteArray()
                        Dim bytes(15) As Byte
                        Array.Copy(mag, bytes, Math.Min(16, mag.Length))
                        B(17, CByte(If(d < 0, 0, 1)))
                        B(bytes)
                        Return
                    Case Kind.DateTime
                        Dim d As Date
                        If Database.ToDate(v, d) Then
                            Dim days As Integer = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                            Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                            If ticks >= 25920000 Then ticks = 25919999
                            B(8) : B(BitConverter.GetBytes(days)) : B(BitConverter.GetBytes(CUInt(ticks)))
                            Return
                        End If
                    Case Kind.Text
                        Plp(Encoding.Unicode.GetBytes(Database.Str(v)))
                        Return
                    Case Kind.Binary
                        Plp(If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Database.Str(v))))
                        Return
                End Select
            End If
        Catch ex As Exception
        End Try
        ' NULL
        If col.Kind = Kind.Text OrElse col.Kind = Kind.Binary Then
            U64(ULong.MaxValue)
        Else
            B(0)
        End If
    End Sub

    Private Sub Plp(data() As Byte)
        U64(CULng(data.Length))
        If data.Length > 0 Then
            U32(data.Length)
            B(data)
        End If
        U32(0)
    End Sub

#End Region

End Class
