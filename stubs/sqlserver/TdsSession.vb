Imports System.Net.Sockets
Imports System.Numerics
Imports Npgsql

''' <summary>
''' One client connection: TDS messages in, PostgreSQL statements out, TDS tokens back.
''' </summary>
Public Class TdsSession
    Private Const PgHostVariable = "SHP1_PGHOST"
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x409, code page 1252.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private Shared ReadOnly Unicode As Encoding = Encoding.Unicode

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private pg As NpgsqlConnection
    Private tx As NpgsqlTransaction
    Private packetId As Byte

    Public Sub New(client As TcpClient)
        Me.client = client
        stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : SendPrelogin()
                    Case &H10 : If Not Login(message) Then Exit Do
                    Case &H1 : Execute(Unicode.GetString(message, HeadersLength(message), message.Length - HeadersLength(message)), New Dictionary(Of String, Object), False)
                    Case &H3 : Rpc(message)
                    Case &HE : Transaction(message)
                    ' An attention message only gets its DONE with the attention flag and nothing
                    ' is cancelled, unlike SQL Server, which stops the running request.
                    Case &H6 : Send(Done(&HFD, &H20, 0, 0))
                    ' Other message types, such as bulk load or SSPI, end the session here, where
                    ' SQL Server would handle them.
                    Case Else : Throw New NotSupportedException($"TDS message type {type}")
                End Select
            Loop
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            pg?.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadExactly(data) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExactly(buffer As Byte()) As Boolean
        Dim done = 0
        While done < buffer.Length
            Dim n = stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    Private Sub Send(data As Byte(), Optional type As Byte = 4)
        ' Packets are always cut at 4096 bytes. The packet size the client asks for in its login
        ' is ignored, unlike SQL Server, which can agree to another size.
        Const MaxData = 4096 - 8
        Dim offset = 0
        Do
            Dim n = Math.Min(MaxData, data.Length - offset)
            Dim last = offset + n = data.Length
            Dim length = n + 8
            packetId = CByte((packetId + 1) Mod 256)
            Dim header As Byte() = {type, CByte(If(last, 1, 0)), CByte(length >> 8), CByte(length And &HFF), 0, 0, packetId, 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, n)
            offset += n
            If last Then Exit Do
        Loop
    End Sub

    ' ---- login ----

    Private Sub SendPrelogin()
        ' Options VERSION, ENCRYPTION (2: not supported), INSTOPT, THREADID, then their data.
        Dim sizes = {6, 1, 1, 4}
        Dim w As New MemoryStream
        Dim offset = sizes.Length * 5 + 1
        For i = 0 To sizes.Length - 1
            w.Write({CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(sizes(i))}, 0, 5)
            offset += sizes(i)
        Next
        w.WriteByte(&HFF)
        w.Write({10, 0, 0, 0, 0, 0, 2, 0, 0, 0, 0, 0}, 0, 12)
        Send(w.ToArray())
    End Sub

    Private Function Login(m As Byte()) As Boolean
        Dim text = Function(at As Integer) Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
        Dim user = text(40), database = text(68)
        ' The password is sent with its nibbles swapped and each byte XORed with 0xA5.
        Dim pw = m.Skip(BitConverter.ToUInt16(m, 44)).Take(BitConverter.ToUInt16(m, 46) * 2).
            Select(Function(b) CByte(((b Xor &HA5) >> 4) Or (((b Xor &HA5) And &HF) << 4))).ToArray()
        Dim csb As New NpgsqlConnectionStringBuilder With {
            .Host = If(Environment.GetEnvironmentVariable(PgHostVariable), "localhost"),
            .Username = user, .Password = Unicode.GetString(pw), .Database = database, .Pooling = False}
        Dim w As New MemoryStream
        Try
            pg = New NpgsqlConnection(csb.ConnectionString)
            pg.Open()
        Catch ex As Exception
            ' SQL Server sends the client only the generic login-failed text; this stub appends
            ' the PostgreSQL error.
            WriteError(w, 18456, $"Login failed for user '{user}'. {ex.Message}")
            w.Write(Done(&HFD, 2, 0, 0))
            Send(w.ToArray())
            Return False
        End Try
        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write({&H74, 0, 0, 4}, 0, 4)
        BVarChar(ack, "Microsoft SQL Server")
        ack.Write({10, 0, 0, 0}, 0, 4)
        Token(w, &HAD, ack.ToArray())
        EnvChange(w, 1, BVarCharBytes(database), BVarCharBytes(""))
        EnvChange(w, 7, New Byte() {5}.Concat(Collation).ToArray(), {0})
        EnvChange(w, 4, BVarCharBytes("4096"), BVarCharBytes("4096"))
        w.Write(Done(&HFD, 0, 0, 0))
        Send(w.ToArray())
        Return True
    End Function

    ' ---- requests ----

    ''' <summary>
    ''' Length of the ALL_HEADERS block that starts batches, RPCs and transaction requests.
    ''' </summary>
    Private Shared Function HeadersLength(m As Byte()) As Integer
        Return CInt(BitConverter.ToUInt32(m, 0))
    End Function

    Private Sub Rpc(m As Byte())
        Dim pos = HeadersLength(m)
        If BitConverter.ToUInt16(m, pos) = &HFFFF Then
            pos += 4
        Else
            pos += 2 + BitConverter.ToUInt16(m, pos) * 2
        End If
        pos += 2
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While pos < m.Length
            Dim name = Unicode.GetString(m, pos + 1, m(pos) * 2)
            pos += 1 + m(pos) * 2 + 1
            values.Add(New KeyValuePair(Of String, Object)(name.TrimStart("@"c), ReadValue(m, pos)))
        End While
        ' sp_executesql: statement, parameter declarations, then the values.
        Execute(CStr(values(0).Value), values.Skip(2).ToDictionary(Function(p) p.Key, Function(p) p.Value), True)
    End Sub

    Private Function ReadValue(m As Byte(), ByRef pos As Integer) As Object
        Dim type = m(pos)
        pos += 1
        Select Case type
            Case &H26, &H68, &H6F ' INTN, BITN, DATETIMN
                Dim len = m(pos + 1)
                pos += 2 + len
                If len = 0 Then Return DBNull.Value
                Dim at = pos - len
                If type = &H68 Then Return m(at) <> 0
                If type = &H6F Then
                    Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(m, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, at + 4) / 0.3))
                End If
                Select Case len
                    Case 1 : Return CInt(m(at))
                    Case 2 : Return BitConverter.ToInt16(m, at)
                    Case 4 : Return BitConverter.ToInt32(m, at)
                    Case Else : Return BitConverter.ToInt64(m, at)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                Dim scale = m(pos + 2), len = m(pos + 3)
                pos += 4 + len
                If len = 0 Then Return DBNull.Value
                Dim magnitude As New BigInteger(m.Skip(pos - len + 1).Take(len - 1).Concat({CByte(0)}).ToArray())
                Dim value = CDec(magnitude) / CDec(Math.Pow(10, scale))
                Return If(m(pos - len) = 1, value, -value)
            Case &HA7, &HAF, &HE7, &HEF ' VARCHAR, CHAR, NVARCHAR, NCHAR
                Dim enc = If(type = &HA7 OrElse type = &HAF, Ansi, Unicode)
                Dim max = BitConverter.ToUInt16(m, pos)
                pos += 7
                Dim bytes As New MemoryStream
                If max = &HFFFF Then
                    If BitConverter.ToUInt64(m, pos) = ULong.MaxValue Then pos += 8 : Return DBNull.Value
                    pos += 8
                    Do
                        Dim chunk = CInt(BitConverter.ToUInt32(m, pos))
                        pos += 4
                        If chunk = 0 Then Exit Do
                        bytes.Write(m, pos, chunk)
                        pos += chunk
                    Loop
                Else
                    Dim len = BitConverter.ToUInt16(m, pos)
                    pos += 2
                    If len = &HFFFF Then Return DBNull.Value
                    bytes.Write(m, pos, len)
                    pos += len
                End If
                Return enc.GetString(bytes.ToArray())
            Case Else
                Throw New NotSupportedException($"TDS parameter type {type:X2}")
        End Select
    End Function

    Private Sub Transaction(m As Byte())
        Dim w As New MemoryStream
        ' Every transaction gets descriptor 1, where SQL Server gives each transaction its own.
        Dim id = BitConverter.GetBytes(1L)
        Select Case BitConverter.ToUInt16(m, HeadersLength(m))
            Case 5 ' begin
                ' The isolation level and name in the begin request are ignored, so PostgreSQL's
                ' default level applies.
                tx = pg.BeginTransaction()
                EnvChange(w, 8, New Byte() {8}.Concat(id).ToArray(), {0})
            Case 7 ' commit
                tx?.Commit()
                tx = Nothing
                EnvChange(w, 9, {0}, New Byte() {8}.Concat(id).ToArray())
            Case 8 ' rollback
                tx?.Rollback()
                tx = Nothing
                EnvChange(w, 10, {0}, New Byte() {8}.Concat(id).ToArray())
        End Select
        w.Write(Done(&HFD, 0, 0, 0))
        Send(w.ToArray())
    End Sub

    ''' <summary>
    ''' Runs each statement of a batch; rows, counts and errors go back as tokens. An error ends
    ''' the batch.
    ''' </summary>
    Private Sub Execute(sql As String, values As Dictionary(Of String, Object), isRpc As Boolean)
        Dim w As New MemoryStream
        Dim doneToken As Byte = If(isRpc, &HFF, &HFD)
        Dim failed = False
        For Each statement In TSql.SplitStatements(sql)
            Dim pgSql = TSql.Rewrite(statement)
            Dim verb = statement.TrimStart().Split(" "c, ControlChars.Lf, ControlChars.Cr)(0).ToUpperInvariant()
            Dim curCmd As UShort = CommandCode(verb)
            Try
                Using cmd As New NpgsqlCommand(pgSql, pg, tx)
                    For Each p In values
                        If Text.RegularExpressions.Regex.IsMatch(pgSql, "@" & p.Key & "\b") Then cmd.Parameters.AddWithValue(p.Key, p.Value)
                    Next
                    Using reader = cmd.ExecuteReader()
                        Dim count As Long = reader.RecordsAffected
                        If reader.FieldCount > 0 Then count = WriteRows(w, reader)
                        w.Write(Done(doneToken, &H11, curCmd, count))
                    End Using
                End Using
            Catch ex As Exception
                Console.Error.WriteLine($"{ex.Message} in: {pgSql}")
                ' Each failure is reported as error 50000, severity 16, with PostgreSQL's message,
                ' not with SQL Server's own error number.
                WriteError(w, 50000, ex.Message)
                failed = True
                Exit For
            End Try
        Next
        If isRpc Then
            ' The return status is always 0.
            Token(w, &H79, BitConverter.GetBytes(0))
            w.Write(Done(&HFE, CUShort(If(failed, 2, 0)), &HE0, 0))
        Else
            w.Write(Done(&HFD, CUShort(If(failed, 2, 0)), 0, 0))
        End If
        Send(w.ToArray())
    End Sub

    Private Shared Function CommandCode(verb As String) As UShort
        Select Case verb
            Case "SELECT" : Return &HC1
            Case "INSERT" : Return &HC3
            Case "DELETE" : Return &HC4
            Case "UPDATE" : Return &HC5
            Case Else : Return 0
        End Select
    End Function

    ' ---- result tokens ----

    ''' <summary>
    ''' COLMETADATA then one ROW token a row; returns the row count.
    ''' </summary>
    Private Shared Function WriteRows(w As MemoryStream, reader As NpgsqlDataReader) As Long
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            rows.Add(row)
        End While
        Dim types = Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetFieldType(i)).ToArray()
        ' Decimal columns are sent as NUMERIC(38, s), s the largest scale among their values.
        Dim scales = Enumerable.Range(0, types.Length).Select(Function(i) rows.Select(Function(r) If(TypeOf r(i) Is Decimal, CInt(Decimal.GetBits(CDec(r(i)))(3) >> 16 And &HFF), 0)).DefaultIfEmpty(0).Max()).ToArray()
        w.WriteByte(&H81)
        w.Write(BitConverter.GetBytes(CUShort(types.Length)))
        For i = 0 To types.Length - 1
            w.Write({0, 0, 0, 0, 1, 0}, 0, 6)
            Select Case types(i)
                Case GetType(Integer) : w.Write({&H26, 4}, 0, 2)
                Case GetType(Long) : w.Write({&H26, 8}, 0, 2)
                Case GetType(Short) : w.Write({&H26, 2}, 0, 2)
                Case GetType(Boolean) : w.Write({&H68, 1}, 0, 2)
                Case GetType(Decimal) : w.Write({&H6C, 17, 38, CByte(scales(i))}, 0, 4)
                Case GetType(Date) : w.Write({&H6F, 8}, 0, 2)
                Case Else
                    ' Any other column type, text or not, is described as NVARCHAR(MAX), whereas
                    ' SQL Server describes each column by its declared type.
                    w.Write({&HE7, &HFF, &HFF}, 0, 3)
                    w.Write(Collation, 0, 5)
            End Select
            BVarChar(w, reader.GetName(i))
        Next
        For Each row In rows
            w.WriteByte(&HD1)
            For i = 0 To types.Length - 1
                WriteValue(w, types(i), row(i), scales(i))
            Next
        Next
        Return rows.Count
    End Function

    Private Shared Sub WriteValue(w As MemoryStream, type As Type, value As Object, scale As Integer)
        Dim isNull = value Is DBNull.Value
        Select Case type
            Case GetType(Integer), GetType(Long), GetType(Short), GetType(Boolean), GetType(Date), GetType(Decimal)
                If isNull Then w.WriteByte(0) : Return
        End Select
        Select Case type
            Case GetType(Integer) : w.WriteByte(4) : w.Write(BitConverter.GetBytes(CInt(value)))
            Case GetType(Long) : w.WriteByte(8) : w.Write(BitConverter.GetBytes(CLng(value)))
            Case GetType(Short) : w.WriteByte(2) : w.Write(BitConverter.GetBytes(CShort(value)))
            Case GetType(Boolean) : w.Write({1, CByte(If(CBool(value), 1, 0))}, 0, 2)
            Case GetType(Decimal)
                Dim d = CDec(value)
                Dim magnitude = New BigInteger(Math.Abs(d) * CDec(Math.Pow(10, scale)))
                Dim bytes = magnitude.ToByteArray()
                w.Write({17, CByte(If(d < 0, 0, 1))}, 0, 2)
                w.Write(bytes.Concat(New Byte(15) {}).Take(16).ToArray(), 0, 16)
            Case GetType(Date)
                Dim d = CDate(value)
                w.WriteByte(8)
                w.Write(BitConverter.GetBytes(CInt((d.Date - New Date(1900, 1, 1)).TotalDays)))
                w.Write(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
            Case Else ' NVARCHAR(MAX), sent as one PLP chunk
                If isNull Then w.Write(BitConverter.GetBytes(ULong.MaxValue)) : Return
                Dim bytes = Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                w.Write(BitConverter.GetBytes(CULng(bytes.Length)))
                If bytes.Length > 0 Then w.Write(BitConverter.GetBytes(bytes.Length)) : w.Write(bytes)
                w.Write(BitConverter.GetBytes(0))
        End Select
    End Sub

    Private Shared Function Done(token As Byte, status As UShort, curCmd As UShort, count As Long) As Byte()
        Return {token}.Concat(BitConverter.GetBytes(status)).Concat(BitConverter.GetBytes(curCmd)).Concat(BitConverter.GetBytes(count)).ToArray()
    End Function

    Private Shared Sub WriteError(w As MemoryStream, number As Integer, message As String)
        Dim e As New MemoryStream
        e.Write(BitConverter.GetBytes(number))
        e.Write({1, 16}, 0, 2)
        e.Write(BitConverter.GetBytes(CUShort(message.Length)))
        e.Write(Unicode.GetBytes(message))
        BVarChar(e, "shp1-sqlserver")
        BVarChar(e, "")
        e.Write(BitConverter.GetBytes(1))
        Token(w, &HAA, e.ToArray())
    End Sub

    Private Shared Sub EnvChange(w As MemoryStream, type As Byte, newValue As Byte(), oldValue As Byte())
        Token(w, &HE3, {type}.Concat(newValue).Concat(oldValue).ToArray())
    End Sub

    ''' <summary>
    ''' A token with a two-byte length.
    ''' </summary>
    Private Shared Sub Token(w As MemoryStream, type As Byte, data As Byte())
        w.WriteByte(type)
        If type <> &H79 Then w.Write(BitConverter.GetBytes(CUShort(data.Length)))
        w.Write(data)
    End Sub

    Private Shared Function BVarCharBytes(s As String) As Byte()
        Return {CByte(s.Length)}.Concat(Unicode.GetBytes(s)).ToArray()
    End Function

    Private Shared Sub BVarChar(w As MemoryStream, s As String)
        w.Write(BVarCharBytes(s))
    End Sub

End Class
