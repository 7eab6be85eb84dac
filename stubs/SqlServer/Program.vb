' Stand-in for SQL Server 2008 R2, for the program's tests and tries (SQL Server can't be had here).
' It speaks TDS to System.Data.SqlClient on 127.0.0.1:PORT (Tds*.vb), runs the T-SQL over one SQLite file a database
' in DATAFOLDER (Engine*.vb), accepts the SQL logins given, and answers SQL Server Browser on UDP 127.0.0.1:1434.
' Start: SqlServerStandIn PORT DATAFOLDER LOGIN:PASSWORD [LOGIN:PASSWORD ...]
Module Program
    Sub Main(args As String())
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: SqlServerStandIn PORT DATAFOLDER LOGIN:PASSWORD [LOGIN:PASSWORD ...]")
            Environment.Exit(2)
        End If
        Dim port = Integer.Parse(args(0))
        Dim logins As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each a In args.Skip(2)
            Dim i = a.IndexOf(":"c)
            logins(a.Substring(0, i)) = a.Substring(i + 1)
        Next
        Dim engine As New Engine(args(1), logins)
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, port)
        listener.Start()
        StartBrowser(port)
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Call New TdsConnection(client, engine).Run()) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>SQL Server Browser (MC-SQLR): answers CLNT_BCAST_EX and CLNT_UCAST_EX with this default instance.</summary>
    Sub StartBrowser(port As Integer)
        Dim udp As Net.Sockets.UdpClient
        Try
            udp = New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 1434))
        Catch ex As Net.Sockets.SocketException
            Console.WriteLine("warning: UDP 127.0.0.1:1434 is taken (" & ex.Message & "); SQL Server Browser not answered")
            Return
        End Try
        Dim body = Text.Encoding.ASCII.GetBytes("ServerName;" & Environment.MachineName &
            ";InstanceName;MSSQLSERVER;IsClustered;No;Version;10.50.1600.1;tcp;" & port & ";;")
        Dim reply = New Byte() {5, CByte(body.Length And &HFF), CByte(body.Length >> 8)}.Concat(body).ToArray()
        Dim t As New Threading.Thread(
            Sub()
                Do
                    Dim from As New Net.IPEndPoint(Net.IPAddress.Any, 0)
                    Try
                        Dim req = udp.Receive(from)
                        If req.Length > 0 AndAlso (req(0) = 2 OrElse req(0) = 3) Then udp.Send(reply, reply.Length, from)
                    Catch ex As Net.Sockets.SocketException
                    End Try
                Loop
            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub
End Module
