' SQL Server stand-in, used only because SQL Server can't be had here: a small TDS 7.4 server on 127.0.0.1
' (port from the first argument, default 1433) that accepts any login and hands every statement to MariaDB.
Module Program
    Public Const MariaDb As String = "Server=/run/mysqld/mysqld.sock;Protocol=Unix;User ID=sqlstandin;Password=sqlstandin;" &
        "AllowUserVariables=true;NoBackslashEscapes=true;TreatTinyAsBoolean=false;DefaultCommandTimeout=0"

    Sub Main(args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 0, CInt(args(0)), 1433))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim s As New Session(listener.AcceptTcpClient())
            Call New Thread(AddressOf s.Run) With {.IsBackground = True}.Start()
        Loop
    End Sub
End Module

' One client connection with its own MariaDB session.
Class Session
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, 0, &H34} ' SQL_Latin1_General_CP1_CI_AS
    ReadOnly tcp As TcpClient, net As NetworkStream, gate As New Object
    Dim db As MySqlConnection, loginDb As String = "master", packetSize As Integer = 4096
    Dim busy, attn As Boolean, running As MySqlCommand, worker As Thread, lastDone As Long

    Sub New(c As TcpClient)
        tcp = c : tcp.NoDelay = True : net = c.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Byte
                Dim msg = Receive(type, status)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case 18 : Send(Prelogin())
                    Case 16 : Login(msg)
                    Case 6 : Attention(True)
                    Case 1, 3 : Start(type = 3, msg, (status And 8) <> 0)
                End Select
            Loop
        Catch ex As Exception
            Console.WriteLine("connection: " & ex.Message)
        End Try
        Attention(False)
        If worker IsNot Nothing Then worker.Join()
        If db IsNot Nothing Then db.Dispose()
        tcp.Close()
    End Sub

    ' Reads one message (all its packets); Nothing when the client has gone.
    Function Receive(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream, h(7) As Byte, first = True
        Do
            If Not Fill(h) Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim p(h(2) * 256 + h(3) - 9) As Byte
            If Not Fill(p) Then Return Nothing
            body.Write(p, 0, p.Length)
        Loop Until (h(1) And 1) <> 0
        Return body.ToArray()
    End Function

    Function Fill(b As Byte()) As Boolean
        Dim n = 0
        While n < b.Length
            Dim r = net.Read(b, n, b.Length - n)
            If r <= 0 Then Return False
            n += r
        End While
        Return True
    End Function

    ' Sends one reply message in packets of the negotiated size.
    Sub Send(payload As Byte())
        Dim ms As New MemoryStream, pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, payload.Length - pos)
            ms.Write(New Byte() {4, CByte(If(pos + n >= payload.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}, 0, 8)
            ms.Write(payload, pos, n) : pos += n : id += 1
        Loop While pos < payload.Length
        SyncLock gate
            net.Write(ms.ToArray(), 0, CInt(ms.Length))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The reply is fixed and ignores what the client asked for; it always answers that encryption
    ''' is not supported, unlike SQL Server, which can encrypt at least the login exchange.
    ''' </summary>
    Shared Function Prelogin() As Byte()
        ' VERSION 16.0.1000, ENCRYPTION = NOT_SUP, INSTOPT = 0, MARS = 0
        Return New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                           16, 0, 3, &HE8, 0, 0, 2, 0, 0}
    End Function

    ''' <summary>
    ''' This stub accepts any login name and password, and creates a missing database on the spot.
    ''' SQL Server checks the credentials and refuses a login to a database that does not exist.
    ''' </summary>
    Sub Login(m As Byte())
        Dim size = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)))
        Dim name = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), BitConverter.ToUInt16(m, 70) * 2)
        If name = "" Then name = "master"
        Dim w = NewWriter()
        Try
            db = New MySqlConnection(MariaDb)
            db.Open()
            Using c As New MySqlCommand("SET SESSION sql_mode = 'MSSQL,NO_BACKSLASH_ESCAPES', group_concat_max_len = 4294967295; " &
                                        "CREATE DATABASE IF NOT EXISTS " & Quote(name) & "; USE " & Quote(name), db)
                c.ExecuteNonQuery()
            End Using
            loginDb = name
            EnvChange(w, 1, name, "master")
            w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(Collation) : w.Write(CByte(0))
            Dim prog = Encoding.Unicode.GetBytes("Microsoft SQL Server")
            w.Write(CByte(&HAD)) : w.Write(CUShort(10 + prog.Length)) : w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4})
            w.Write(CByte(prog.Length \ 2)) : w.Write(prog) : w.Write(New Byte() {16, 0, 3, &HE8})
            EnvChange(w, 4, size.ToString(), "4096")
            Done(w, &HFD, 0, 0, 0)
        Catch ex As Exception
            ErrorToken(w, 18456, ex.Message)
            Done(w, &HFD, 2, 0, 0)
        End Try
        Send(Bytes(w))
        packetSize = size
    End Sub

    Shared Function Quote(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    ' ATTENTION (reply = True) or the client gone: stop the running statement.
    Sub Attention(reply As Boolean)
        Dim c As MySqlCommand
        SyncLock gate
            If Not busy Then
                If reply Then Dim w = NewWriter() : Done(w, &HFD, &H20, 0, 0) : Send(Bytes(w))
                Return
            End If
            attn = True : c = running
        End SyncLock
        Try
            If c IsNot Nothing Then c.Cancel() ' KILL QUERY from a second MariaDB connection
        Catch ex As Exception
        End Try
    End Sub

    Sub Start(rpc As Boolean, msg As Byte(), reset As Boolean)
        If worker IsNot Nothing Then worker.Join()
        SyncLock gate
            busy = True : attn = False
        End SyncLock
        worker = New Thread(Sub() Execute(rpc, msg, reset)) With {.IsBackground = True}
        worker.Start()
    End Sub

    ' Runs a SQL batch or an sp_executesql RPC and sends its reply (or DONE_ATTN when cancelled).
    Sub Execute(rpc As Boolean, m As Byte(), reset As Boolean)
        Dim w = NewWriter(), failed = False
        lastDone = -1
        Try
            If reset Then
                ' A reset here only switches back to the login database. SQL Server's connection
                ' reset also drops temporary tables and restores the session's options.
                RunOne("USE " & Quote(loginDb), New List(Of MySqlParameter), Nothing, 0)
                w.Write(New Byte() {&HE3, 3, 0, 18, 0, 0})
            End If
            Dim ps As New List(Of MySqlParameter)
            Dim sql = If(rpc, ReadRpc(m, ps), Encoding.Unicode.GetString(m, BitConverter.ToInt32(m, 0), m.Length - BitConverter.ToInt32(m, 0)))
            RunText(sql, ps, w, CByte(If(rpc, &HFF, &HFD)))
        Catch ex As Exception
            ' The error numbers sent are MariaDB's own, or 50000 for other failures, not SQL
            ' Server's, so client code that tests for a SQL Server error number will not find a
            ' match.
            ErrorToken(w, If(TypeOf ex Is MySqlException, DirectCast(ex, MySqlException).Number, 50000), ex.Message)
            failed = True
        End Try
        If rpc OrElse failed OrElse lastDone < 0 Then
            Done(w, CByte(If(rpc, &HFE, &HFD)), CUShort(If(failed, 2, 0)), 0, 0)
        Else
            w.Flush() : w.BaseStream.Position = lastDone + 1 : w.Write(CUShort(&H10)) ' the last DONE: no DONE_MORE
        End If
        SyncLock gate
            Try
                If attn Then
                    Dim a = NewWriter() : Done(a, &HFD, &H20, 0, 0) : Send(Bytes(a))
                Else
                    Send(Bytes(w))
                End If
            Catch ex As Exception
            End Try
            busy = False : running = Nothing
        End SyncLock
    End Sub

    Sub RunText(sql As String, ps As List(Of MySqlParameter), w As BinaryWriter, doneToken As Byte)
        For Each stmt In TSql.Split(sql)
            Dim v = TSql.ExecVar(stmt)
            If v IsNot Nothing Then
                Using c = NewCommand("SELECT " & v, ps)
                    Dim text = c.ExecuteScalar()
                    If text IsNot Nothing AndAlso Not IsDBNull(text) Then RunText(AsText(text), ps, w, doneToken)
                End Using
            Else
                Dim t = TSql.Translate(stmt)
                If t <> "" Then RunOne(t, ps, w, doneToken)
            End If
        Next
    End Sub

    Function NewCommand(sql As String, ps As List(Of MySqlParameter)) As MySqlCommand
        Dim c As New MySqlCommand(sql, db)
        For Each p In ps
            c.Parameters.AddWithValue(p.ParameterName, p.Value)
        Next
        Return c
    End Function

    ' One statement: a result set (COLMETADATA, ROWs, DONE) or DONE with its row count.
    Sub RunOne(sql As String, ps As List(Of MySqlParameter), w As BinaryWriter, doneToken As Byte)
        Using c = NewCommand(sql, ps)
            SyncLock gate
                If attn Then Throw New OperationCanceledException()
                running = c
            End SyncLock
            Using r = c.ExecuteReader()
                If w Is Nothing Then Return
                If r.FieldCount = 0 Then
                    Done(w, doneToken, &H11, 0, Math.Max(0, r.RecordsAffected))
                    Return
                End If
                ' Every column that is not an integer type is sent as NVARCHAR(MAX) text, so dates
                ' and decimals reach the client as strings. SQL Server sends each column with its
                ' own type.
                Dim n = r.FieldCount, kind(n - 1) As Integer ' 0 text, 4 INT, 8 BIGINT
                w.Write(CByte(&H81)) : w.Write(CUShort(n))
                For i = 0 To n - 1
                    Select Case Type.GetTypeCode(r.GetFieldType(i))
                        Case TypeCode.Boolean, TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32 : kind(i) = 4
                        Case TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : kind(i) = 8
                    End Select
                    w.Write(0) : w.Write(CUShort(1))
                    If kind(i) = 0 Then
                        w.Write(CByte(&HE7)) : w.Write(CUShort(&HFFFF)) : w.Write(Collation) ' NVARCHAR(MAX)
                    Else
                        w.Write(CByte(&H26)) : w.Write(CByte(kind(i)))                           ' INTN
                    End If
                    Dim name = r.GetName(i)
                    If name.Length > 128 Then name = name.Substring(0, 128)
                    w.Write(CByte(name.Length)) : w.Write(Encoding.Unicode.GetBytes(name))
                Next
                Dim rows = 0L
                While r.Read()
                    w.Write(CByte(&HD1))
                    For i = 0 To n - 1
                        Dim v = r.GetValue(i)
                        If IsDBNull(v) Then
                            If kind(i) = 0 Then w.Write(ULong.MaxValue) Else w.Write(CByte(0))
                        ElseIf kind(i) = 4 Then
                            w.Write(CByte(4)) : w.Write(Convert.ToInt32(v))
                        ElseIf kind(i) = 8 Then
                            w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
                        Else
                            Dim b = Encoding.Unicode.GetBytes(AsText(v))
                            w.Write(CULng(b.Length))
                            If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                            w.Write(0)
                        End If
                    Next
                    rows += 1
                End While
                Done(w, doneToken, &H11, &HC1, rows)
            End Using
        End Using
    End Sub

    Shared Function AsText(v As Object) As String
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(DirectCast(v, Byte()))
        If TypeOf v Is DateTime Then
            Dim d = DirectCast(v, DateTime)
            Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
        End If
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ' sp_executesql: returns the statement, fills ps with the parameters.
    Shared Function ReadRpc(m As Byte(), ps As List(Of MySqlParameter)) As String
        Dim r As New BinaryReader(New MemoryStream(m))
        r.ReadBytes(r.ReadInt32() - 4) ' ALL_HEADERS
        Dim len = r.ReadUInt16()
        Dim proc = If(len = &HFFFF, If(r.ReadUInt16() = 10, "sp_executesql", "?"), Encoding.Unicode.GetString(r.ReadBytes(len * 2)))
        ' Only sp_executesql is run here; SQL Server runs any procedure that is called by RPC.
        If Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("The stand-in runs only sp_executesql, not " & proc)
        r.ReadUInt16()
        Dim sql As String = Nothing, index = 0
        While r.BaseStream.Position < m.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            Dim v = ReadValue(r)
            ' The second parameter, the declaration string, is skipped, and values are bound by
            ' name alone. SQL Server checks each value against that declaration.
            If index = 0 Then sql = AsText(v) Else If index > 1 Then ps.Add(New MySqlParameter(name, v))
            index += 1
        End While
        Return sql
    End Function

    ' One RPC parameter value: nvarchar (incl. max), ntext, int/bigint, bit, datetime, decimal.
    Shared Function ReadValue(r As BinaryReader) As Object
        Dim t = r.ReadByte()
        Select Case t
            Case &HE7 ' NVARCHAR
                Dim max = r.ReadUInt16() : r.ReadBytes(5)
                If max = &HFFFF Then
                    Dim total = r.ReadUInt64(), ms As New MemoryStream
                    If total = ULong.MaxValue Then Return DBNull.Value
                    Do
                        Dim chunk = r.ReadInt32()
                        If chunk = 0 Then Exit Do
                        ms.Write(r.ReadBytes(chunk), 0, chunk)
                    Loop
                    Return Encoding.Unicode.GetString(ms.ToArray())
                End If
                Dim n = r.ReadUInt16()
                Return If(n = &HFFFF, DBNull.Value, CObj(Encoding.Unicode.GetString(r.ReadBytes(n))))
            Case &H63 ' NTEXT
                r.ReadInt32() : r.ReadBytes(5)
                Dim n = r.ReadInt32()
                Return If(n < 0, DBNull.Value, CObj(Encoding.Unicode.GetString(r.ReadBytes(n))))
            Case &H26, &H68, &H6F, &H6A, &H6C ' INTN, BITN, DATETIMN, DECIMALN, NUMERICN
                r.ReadByte()
                Dim scale As Byte = 0
                If t = &H6A OrElse t = &H6C Then r.ReadByte() : scale = r.ReadByte()
                Dim n = r.ReadByte(), b = r.ReadBytes(n), x(15) As Byte
                If n = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26
                        If n = 8 Then Return BitConverter.ToInt64(b, 0)
                        If n = 4 Then Return BitConverter.ToInt32(b, 0)
                        Return If(n = 2, CInt(BitConverter.ToInt16(b, 0)), CInt(b(0)))
                    Case &H68 : Return b(0) <> 0
                    Case &H6F
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddTicks(CLng(BitConverter.ToUInt32(b, 4)) * 100000 \ 3)
                    Case Else
                        Array.Copy(b, 1, x, 0, n - 1)
                        Return New Decimal(BitConverter.ToInt32(x, 0), BitConverter.ToInt32(x, 4), BitConverter.ToInt32(x, 8), b(0) = 0, scale)
                End Select
        End Select
        ' Parameter types outside the few handled above are refused, whereas SQL Server accepts
        ' the full set of TDS parameter types.
        Throw New NotSupportedException("The stand-in does not take parameters of TDS type 0x" & t.ToString("X2"))
    End Function

    ' Token writing.
    Shared Function NewWriter() As BinaryWriter
        Return New BinaryWriter(New MemoryStream)
    End Function

    Shared Function Bytes(w As BinaryWriter) As Byte()
        w.Flush()
        Return DirectCast(w.BaseStream, MemoryStream).ToArray()
    End Function

    Shared Sub EnvChange(w As BinaryWriter, type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length))) : w.Write(type)
        w.Write(CByte(newValue.Length)) : w.Write(Encoding.Unicode.GetBytes(newValue))
        w.Write(CByte(oldValue.Length)) : w.Write(Encoding.Unicode.GetBytes(oldValue))
    End Sub

    Sub Done(w As BinaryWriter, token As Byte, status As UShort, curCmd As UShort, count As Long)
        w.Flush() : lastDone = w.BaseStream.Length
        w.Write(token) : w.Write(status) : w.Write(curCmd) : w.Write(count)
    End Sub

    Shared Sub ErrorToken(w As BinaryWriter, number As Integer, message As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        Dim msg = Encoding.Unicode.GetBytes(message), srv = Encoding.Unicode.GetBytes("MariaDB")
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + msg.Length + 1 + srv.Length + 1 + 4))
        w.Write(number) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(message.Length)) : w.Write(msg)
        w.Write(CByte(srv.Length \ 2)) : w.Write(srv) : w.Write(CByte(0)) : w.Write(1)
    End Sub
End Class
