' Stand-in for the COM object SQLDMO.Application (SQL-DMO), which HSqlTool's add-instance dialog
' creates with CreateObject to list the SQL servers it can reach. Mono's CreateObject finds this
' class by its ProgId. ListAvailableSQLServers asks as SQL-DMO does: an SQL Server Resolution
' Protocol request (CLNT_UCAST_EX) to UDP port 1434 (or SQLSTUB_BROWSER_PORT) on this machine,
' and lists every server that answers, by a name that connects: the server name, with ",port"
' when it is not on 1433.
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Namespace SQLDMO

    <ProgId("SQLDMO.Application")>
    Public Class Application
        Public Function ListAvailableSQLServers() As NameList
            Dim names As New List(Of String)
            Dim port As Integer = CInt(If(Environment.GetEnvironmentVariable("SQLSTUB_BROWSER_PORT"), "1434"))
            Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
                udp.Client.ReceiveTimeout = 1000
                udp.Send(New Byte() {3}, 1, New IPEndPoint(IPAddress.Loopback, port))
                Try
                    Do
                        Dim remote As New IPEndPoint(IPAddress.Any, 0)
                        Dim reply() As Byte = udp.Receive(remote)
                        If reply.Length < 3 OrElse reply(0) <> 5 Then Continue Do
                        ' "ServerName;x;InstanceName;y;...;tcp;port;;", one such record per instance.
                        For Each record As String In System.Text.Encoding.ASCII.GetString(reply, 3, reply.Length - 3).Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim f() As String = record.Split(";"c)
                            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                            For i As Integer = 0 To f.Length - 2 Step 2
                                values(f(i)) = f(i + 1)
                            Next
                            Dim name As String = values("ServerName")
                            If values.ContainsKey("tcp") AndAlso values("tcp") <> "1433" Then name &= "," & values("tcp")
                            names.Add(name)
                        Next
                    Loop
                Catch ex As SocketException
                End Try
            End Using
            Return New NameList(names)
        End Function
    End Class

    ''' <summary>SQL-DMO's list of names: Count and a 1-based Item.</summary>
    Public Class NameList
        Private ReadOnly _Names As List(Of String)

        Friend Sub New(ByVal names As List(Of String))
            _Names = names
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _Names.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As String
            Get
                Return _Names(index - 1)
            End Get
        End Property
    End Class

End Namespace
