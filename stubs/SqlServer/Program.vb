' SQL Server stand-in: a console program that speaks TDS 7.x on a loopback port and keeps each
' database in a SQLite file (Mono.Data.Sqlite). Settings: --port N (default 1433) and
' --data FOLDER (default ./data), or the environment variables SQLSTUB_PORT and SQLSTUB_DATA;
' --sa-password P sets the password of the SQL login sa when the data folder is new. Like SQL
' Server Browser, it answers instance queries on UDP --browser-port (default 1434, or
' SQLSTUB_BROWSER_PORT) on the loopback address.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public ServerName As String = Environment.MachineName
    Public Catalog As Catalog
    Public ReadOnly Sessions As New List(Of Session)
    Public ReadOnly Gate As New Object
    Private _NextSpid As Integer = 51

    Public Function Main(ByVal args() As String) As Integer
        Dim port As Integer = CInt(If(Environment.GetEnvironmentVariable("SQLSTUB_PORT"), "1433"))
        Dim data As String = If(Environment.GetEnvironmentVariable("SQLSTUB_DATA"), "data")
        Dim saPassword As String = ""
        Dim browserPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SQLSTUB_BROWSER_PORT"), "1434"))
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : data = args(i + 1)
                Case "--sa-password" : saPassword = args(i + 1)
                Case "--browser-port" : browserPort = CInt(args(i + 1))
            End Select
        Next
        Catalog = New Catalog(Path.GetFullPath(data), saPassword)
        Dim listeners As New List(Of TcpListener)
        For Each address As IPAddress In {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Try
                Dim l As New TcpListener(address, port)
                l.Start()
                listeners.Add(l)
            Catch ex As SocketException
                If address Is IPAddress.Loopback Then Throw
            End Try
        Next
        Dim udp As UdpClient = Nothing
        Try
            udp = New UdpClient(New IPEndPoint(IPAddress.Loopback, browserPort))
        Catch ex As SocketException
            Console.WriteLine("instance queries not answered: UDP port " & browserPort & " is taken")
        End Try
        Console.WriteLine("SQL Server stand-in listening on port " & port & ", data in " & Catalog.Folder)
        For Each l As TcpListener In listeners
            Dim listener As TcpListener = l
            Dim t As New Thread(Sub() AcceptLoop(listener))
            t.IsBackground = True
            t.Start()
        Next
        If udp IsNot Nothing Then Browser(udp, port)
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>
    ''' SQL Server Resolution Protocol: to a CLNT_BCAST_EX (2) or CLNT_UCAST_EX (3) request it
    ''' answers SVR_RESP (5) with this server's name, instance and TCP port.
    ''' </summary>
    Private Sub Browser(ByVal udp As UdpClient, ByVal port As Integer)
        Do
            Dim remote As New IPEndPoint(IPAddress.Any, 0)
            Dim request() As Byte = udp.Receive(remote)
            If request.Length = 0 OrElse (request(0) <> 2 AndAlso request(0) <> 3) Then Continue Do
            Dim text() As Byte = Encoding.ASCII.GetBytes("ServerName;localhost;InstanceName;MSSQLSERVER;IsClustered;No;Version;10.0.0.0;tcp;" & port & ";;")
            Dim reply As New List(Of Byte) From {5, CByte(text.Length And &HFF), CByte(text.Length >> 8)}
            reply.AddRange(text)
            udp.Send(reply.ToArray(), reply.Count, remote)
        Loop
    End Sub

    Private Sub AcceptLoop(ByVal listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim s As Session
            SyncLock Gate
                s = New Session(client, _NextSpid)
                _NextSpid += 1
                Sessions.Add(s)
            End SyncLock
            Dim t As New Thread(AddressOf s.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module
