' Stand-in for System.Data.Sql.SqlDataSourceEnumerator, whose GetDataSources throws
' NotImplementedException under Mono. Being in the program's root namespace, this class takes
' precedence over the imported one. It asks SQL Server Browser (MC-SQLR) at each host of the
' setting SqlBrowserHosts (';' or ',' separated): a CLNT_UCAST_EX request (0x03) to UDP 1434,
' answered by SVR_RESP (0x05, a 2-byte length, then records
' "ServerName;S;InstanceName;I;IsClustered;No;Version;10.50.x;tcp;1433;;"). A host that does not
' answer within a second is skipped. Only the members the login form calls are here.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public NotInheritable Class SqlDataSourceEnumerator

    Public Shared ReadOnly Instance As New SqlDataSourceEnumerator

    Private Sub New()
    End Sub

    ''' <summary>
    ''' One row a SQL Server instance, with the columns of the framework's table: ServerName,
    ''' InstanceName ("" for the default instance MSSQLSERVER), IsClustered and Version.
    ''' </summary>
    Public Function GetDataSources() As DataTable
        Dim dtServers As New DataTable("SqlDataSources")
        Dim strHost As String
        Dim address As IPAddress
        Dim remote As IPEndPoint = Nothing
        Dim bytReply() As Byte

        For Each strColumn As String In New String() {"ServerName", "InstanceName", "IsClustered", "Version"}
            dtServers.Columns.Add(strColumn, GetType(String))
        Next
        For Each strHost In My.Settings.SqlBrowserHosts.Split(New Char() {";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            Try
                address = Array.Find(Dns.GetHostAddresses(strHost.Trim), Function(a) a.AddressFamily = AddressFamily.InterNetwork)
                If address Is Nothing Then Continue For
                Using udp As New UdpClient(AddressFamily.InterNetwork)
                    udp.Client.ReceiveTimeout = 1000
                    udp.Send(New Byte() {3}, 1, New IPEndPoint(address, 1434))
                    bytReply = udp.Receive(remote)
                End Using
                If bytReply.Length > 3 AndAlso bytReply(0) = 5 Then
                    AddRecords(dtServers, Encoding.Default.GetString(bytReply, 3, bytReply.Length - 3))
                End If
            Catch ex As SocketException
                ' No SQL Server Browser answered at this host.
            End Try
        Next
        Return dtServers
    End Function

    Private Sub AddRecords(ByVal dtServers As DataTable, ByVal strReply As String)
        Dim strParts() As String
        Dim values As Dictionary(Of String, String)
        Dim i As Integer

        For Each strRecord As String In strReply.Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
            strParts = strRecord.Split(";"c)
            values = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For i = 0 To strParts.Length - 2 Step 2
                values(strParts(i)) = strParts(i + 1)
            Next
            If values.ContainsKey("ServerName") Then
                dtServers.Rows.Add(values("ServerName"), _
                    If(values.ContainsKey("InstanceName") AndAlso Not values("InstanceName").Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase), values("InstanceName"), ""), _
                    If(values.ContainsKey("IsClustered"), values("IsClustered"), ""), _
                    If(values.ContainsKey("Version"), values("Version"), ""))
            End If
        Next
    End Sub
End Class
