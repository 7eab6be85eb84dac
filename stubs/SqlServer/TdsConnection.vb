' SQL Server stand-in: one client connection, speaking TDS as System.Data.SqlClient does (it answers as TDS 7.3B):
' PRELOGIN, LOGIN7, SQL batches, RPC calls of sp_executesql and attention. A request runs on a worker thread while
' this thread keeps reading the socket, so that an attention can cancel it.

Class TdsConnection
    Private ReadOnly mClient As Net.Sockets.TcpClient
    Private ReadOnly mStream As Net.Sockets.NetworkStream
    Private ReadOnly mEngine As Engine
    Private ReadOnly mWriteLock As New Object
    Private mPacketSize As Integer = 4096
    Private mPacketId As Byte
    Private mSession As Session
    Private mLogin, mLoginDatabase As String
    Private mWorker As Threading.Thread
    Private mCancel As Threading.CancellationTokenSource

    Sub New(client As Net.Sockets.TcpClient, engine As Engine)
        mClient = client : mStream = client.GetStream() : mEngine = engine
        mClient.NoDelay = True
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Only the message types listed here are handled; any other, such as the
                ' transaction manager request (type 14) that SqlClient sends for BeginTransaction,
                ' is read and dropped without a reply, whereas SQL Server answers it.
                Select Case type
                    Case &H12 ' PRELOGIN: version 10.50.1600, encryption not supported, instance ok, no MARS
                        Send(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                                         10, 50, 6, 64, 0, 0, 2, 0, 0})
                    Case &H10
                        If Not Login(msg) Then Exit Do
                    Case 1, 3 ' SQL batch, RPC
                        If mSession Is Nothing Then Exit Do
                        WaitWorker()
                        If (status And 8) <> 0 Then ' a pooled connection is reused: back to the login's database
                            mSession.Close()
                            mSession = mEngine.OpenSession(mLogin, mLoginDatabase)
                        End If
                        StartRequest(type = 3, msg)
                    Case 6 ' attention
                        mCancel?.Cancel()
                        WaitWorker()
                        Dim w As New TdsWriter
                        w.Done(&HFD, TdsWriter.DoneAttn, 0, 0)
                        Send(w.ToArray())
                End Select
            Loop
        Catch ex As Exception
            If Not TypeOf ex Is IO.IOException Then Console.Error.WriteLine(ex)
        Finally
            mCancel?.Cancel()
            WaitWorker()
            mSession?.Close()
            mClient.Close()
        End Try
    End Sub

    ''' <summary>Reads the packets of one message; Nothing once the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New IO.MemoryStream, header(7) As Byte, first = True
        Do
            If Not ReadFully(header) Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) <> 0
        Return body.ToArray()
    End Function

    Private Function ReadFully(buffer As Byte()) As Boolean
        Dim n = 0
        While n < buffer.Length
            Dim r = mStream.Read(buffer, n, buffer.Length - n)
            If r = 0 Then Return False
            n += r
        End While
        Return True
    End Function

    ''' <summary>Sends one reply message (type 4) in packets of the negotiated size.</summary>
    Private Sub Send(message As Byte())
        SyncLock mWriteLock
            Dim pos = 0
            Do
                Dim n = Math.Min(mPacketSize - 8, message.Length - pos)
                Dim packet(n + 7) As Byte
                packet(0) = 4 : packet(1) = If(pos + n >= message.Length, 1, 0)
                ' Every packet on every connection carries the fixed SPID 51 in its header,
                ' whereas SQL Server puts the session's own process id there.
                packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And &HFF) : packet(5) = 51 : packet(6) = mPacketId
                mPacketId = CByte((mPacketId + 1) And &HFF)
                Buffer.BlockCopy(message, pos, packet, 8, n)
                mStream.Write(packet, 0, packet.Length)
                pos += n
            Loop While pos < message.Length
        End SyncLock
    End Sub

    Private Function Login(m As Byte()) As Boolean
        Dim field = Function(at As Integer) Text.Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
        Dim user = field(40), database = field(68)
        Dim pw = m.Skip(BitConverter.ToUInt16(m, 44)).Take(BitConverter.ToUInt16(m, 46) * 2).Select(
            Function(b) CByte((((b Xor &HA5) << 4) Or ((b Xor &HA5) >> 4)) And &HFF)).ToArray()
        Dim w As New TdsWriter
        Try
            If Not mEngine.CheckLogin(user, Text.Encoding.Unicode.GetString(pw)) Then
                Throw New StandInSqlException(18456, "Login failed for user '" & user & "'.") With {.Severity = 14}
            End If
            mSession = mEngine.OpenSession(user, database)
        Catch ex As StandInSqlException
            w.Message(True, ex.Number, ex.Severity, ex.Message)
            w.Done(&HFD, TdsWriter.DoneError, 0, 0)
            Send(w.ToArray())
            Return False
        End Try
        mLogin = user : mLoginDatabase = mSession.Database
        Dim size = BitConverter.ToInt32(m, 8)
        If size < 512 OrElse size > 32767 Then size = 4096
        w.EnvChange(1, mSession.Database, "master")
        w.Message(False, 5701, 0, "Changed database context to '" & mSession.Database & "'.")
        w.EnvCollation()
        ' The language requested in LOGIN7 is not read and us_english is always reported, whereas
        ' SQL Server sets the requested language or the login's default.
        w.EnvChange(2, "us_english", "")
        w.Message(False, 5703, 0, "Changed language setting to us_english.")
        w.LoginAck()
        w.EnvChange(4, size.ToString(), "4096")
        w.Done(&HFD, 0, 0, 0)
        Send(w.ToArray())
        mPacketSize = size
        Return True
    End Function

    Private Sub StartRequest(isRpc As Boolean, m As Byte())
        Dim r As New IO.BinaryReader(New IO.MemoryStream(m))
        r.BaseStream.Position = r.ReadInt32() ' past ALL_HEADERS
        Dim sql As String = Nothing, pars As New List(Of SqlParameterValue), proc = ""
        If Not isRpc Then
            sql = Text.Encoding.Unicode.GetString(m, CInt(r.BaseStream.Position), m.Length - CInt(r.BaseStream.Position))
        Else
            Dim nameLength = r.ReadUInt16()
            proc = If(nameLength = &HFFFF, r.ReadUInt16().ToString(), Text.Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2)))
            r.ReadUInt16() ' option flags
            While r.BaseStream.Position < m.Length
                pars.Add(TdsWriter.ReadParameter(r))
            End While
            If (proc = "10" OrElse proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase)) AndAlso pars.Count > 0 Then
                sql = pars(0).Value
                pars.RemoveRange(0, Math.Min(2, pars.Count)) ' @stmt and @params
            End If
        End If
        Dim cancel As New Threading.CancellationTokenSource
        mCancel = cancel
        mWorker = New Threading.Thread(Sub() Work(sql, proc, pars, isRpc, cancel.Token)) With {.IsBackground = True}
        mWorker.Start()
    End Sub

    Private Sub Work(sql As String, proc As String, pars As List(Of SqlParameterValue), isRpc As Boolean, token As Threading.CancellationToken)
        Dim items As List(Of BatchItem), reply As Byte()
        Try
            ' Any RPC other than sp_executesql (called by name or by id 10) gets error 2812 here,
            ' whereas SQL Server runs any procedure that exists, such as sp_prepare or a user
            ' procedure.
            If sql Is Nothing Then Throw New StandInSqlException(2812, "Could not find stored procedure '" & proc & "'.")
            items = mSession.Execute(sql, pars, token)
            reply = TdsWriter.Reply(items, isRpc)
        Catch ex As Exception
            If token.IsCancellationRequested Then Return
            Dim se = TryCast(ex, StandInSqlException)
            items = New List(Of BatchItem) From {New MessageItem With {.Number = If(se Is Nothing, 50000, se.Number),
                .Severity = If(se Is Nothing, 16, se.Severity), .Text = ex.Message}}
            reply = TdsWriter.Reply(items, isRpc)
        End Try
        Try
            SyncLock mWriteLock
                If Not token.IsCancellationRequested Then Send(reply)
            End SyncLock
        Catch ex As Exception ' the client has gone
        End Try
    End Sub

    Private Sub WaitWorker()
        mWorker?.Join()
        mWorker = Nothing
    End Sub
End Class
