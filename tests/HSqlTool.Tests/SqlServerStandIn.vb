Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port with a fresh data
''' folder, and stops it when disposed. The SQL login is sa with password "pw".
''' </summary>
Public Class SqlServerStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    ''' <summary>The UDP port on which it answers instance queries (SQLSTUB_BROWSER_PORT for SQL-DMO).</summary>
    Public ReadOnly BrowserPort As Integer
    Public ReadOnly DataFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "sqlstub-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Process As Process

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            BrowserPort = CType(udp.Client.LocalEndPoint, IPEndPoint).Port
        End Using
        Dim exe As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "SqlServer", "SqlServer.exe"))
        _Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --port " & Port & " --data """ & DataFolder & """ --sa-password pw --browser-port " & BrowserPort) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        _Process.StandardOutput.ReadLine()
    End Sub

    ''' <summary>The instance name the program registers: localhost and the port.</summary>
    Public ReadOnly Property InstanceName() As String
        Get
            Return "localhost," & Port
        End Get
    End Property

    Public Function Connect(ByVal database As String) As SqlConnection
        Dim cn As New SqlConnection("data source=" & InstanceName & ";initial catalog=" & database & ";User ID=sa;Password=pw;Pooling=false")
        cn.Open()
        Return cn
    End Function

    ''' <summary>Runs each statement on database through a client of its own.</summary>
    Public Sub Execute(ByVal database As String, ParamArray ByVal statements() As String)
        Using cn As SqlConnection = Connect(database)
            For Each s As String In statements
                Using cmd As New SqlCommand(s, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Function Scalar(ByVal database As String, ByVal sql As String) As Object
        Using cn As SqlConnection = Connect(database)
            Return New SqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>A database Sales with a table, a view, a procedure, a function and a column comment.</summary>
    Public Sub CreateSales()
        Execute("master", "CREATE DATABASE [Sales]")
        Execute("Sales",
            "CREATE TABLE Customer (id int, name nvarchar(50), price money, born datetime)",
            "INSERT INTO Customer VALUES (1, N'山田', 12.5, '2020-01-02 03:04:05')",
            "INSERT INTO Customer VALUES (2, NULL, 3, NULL)",
            "CREATE VIEW CustomerNames AS SELECT name FROM Customer",
            "CREATE PROCEDURE GetCustomer @id int AS" & vbCrLf & "SELECT * FROM Customer WHERE id = @id",
            "CREATE FUNCTION CustomerList() RETURNS TABLE AS RETURN (SELECT * FROM Customer)",
            "EXEC sp_addextendedproperty N'MS_Description', N'顧客名', N'user', N'dbo', N'table', N'Customer', N'column', N'name'")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then _Process.Kill()
        _Process.WaitForExit()
        If IO.Directory.Exists(DataFolder) Then IO.Directory.Delete(DataFolder, True)
    End Sub
End Class
