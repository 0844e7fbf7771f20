' SQL Server stand-in: one client connection, from pre-login and login (SQL login, or Windows
' login through SPNEGO/NTLM as a plain sign-in stand-in that takes the user name and checks no
' password) to SQL batches, RPC calls and transaction requests.
Imports System.Net.Sockets

Public Class Session
    Private ReadOnly _Client As TcpClient
    Private ReadOnly _Tds As TdsStream
    Public ReadOnly Spid As Integer
    Public LoginName As String = ""
    Public HostName As String = ""
    Public Database As String = "master"
    Public Engine As Engine
    Private _TdsVersion As UInteger = &H74000004UI

    ''' <summary>
    ''' False once the client has closed its end: its session may still wait for the gate before it
    ''' ends, and holds no database meanwhile.
    ''' </summary>
    Public ReadOnly Property Connected() As Boolean
        Get
            Return Not (_Client.Client.Poll(0, SelectMode.SelectRead) AndAlso _Client.Available = 0)
        End Get
    End Property

    Public Sub New(ByVal client As TcpClient, ByVal spid As Integer)
        _Client = client
        _Tds = New TdsStream(client.GetStream())
        Me.Spid = spid
    End Sub

    Public Sub Run()
        Try
            Dim type As Byte
            Do
                Dim msg() As Byte = _Tds.ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Dim reply As New TdsWriter
                ' Every message from every session is handled under the one program-wide gate, so
                ' requests never overlap. SQL Server, by contrast, runs the requests of different
                ' sessions concurrently.
                SyncLock Program.Gate
                    Select Case type
                        Case &H12 : PreLogin(reply)
                        Case &H10 : If Not Login(msg, reply) Then Send(reply) : Exit Do
                        Case &H11 : If Not Authenticate(msg, reply) Then Send(reply) : Exit Do
                        Case &H1 : Engine.Batch(msg, reply)
                        Case &H3 : Engine.Rpc(msg, reply)
                        Case &HE : Engine.TransactionRequest(msg, reply)
                        ' An attention gets only a DONE with the attention flag and cancels
                        ' nothing, because the previous request has already finished under the
                        ' gate. SQL Server stops the request that is still running.
                        Case &H6 : reply.Done(&H20, 0)
                    End Select
                End SyncLock
                Send(reply)
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Finally
            SyncLock Program.Gate
                Program.Sessions.Remove(Me)
                If Engine IsNot Nothing Then Engine.Close()
            End SyncLock
            _Client.Close()
        End Try
    End Sub

    Private Sub Send(ByVal reply As TdsWriter)
        _Tds.WriteMessage(&H4, reply.ToArray())
    End Sub

    ' Options: VERSION, ENCRYPTION (2 = not supported, so LOGIN7 comes in clear), INSTOPT,
    ' THREADID, MARS (off), terminator.
    Private Sub PreLogin(ByVal reply As TdsWriter)
        ' Encryption is answered as not supported, so LOGIN7 and everything after it travel in
        ' clear. SQL Server has at least a self-signed certificate and encrypts at least the login
        ' packet.
        Dim payload() As Byte = {10, 0, 0, 0, 0, 0, 2, 0, 0}
        Dim options As New List(Of Byte())
        options.Add(New Byte() {0, 0, 0, 6})
        options.Add(New Byte() {1, 0, 6, 1})
        options.Add(New Byte() {2, 0, 7, 1})
        options.Add(New Byte() {3, 0, 8, 0})
        options.Add(New Byte() {4, 0, 8, 1})
        Dim headerLength As Integer = options.Count * 5 + 1
        Dim b As New List(Of Byte)
        For Each o As Byte() In options
            Dim offset As Integer = headerLength + o(2)
            b.AddRange({o(0), CByte(offset >> 8), CByte(offset And &HFF), 0, o(3)})
        Next
        b.Add(&HFF)
        b.AddRange(payload)
        reply.Bytes(b.ToArray())
    End Sub

    Private Function Login(ByVal msg() As Byte, ByVal reply As TdsWriter) As Boolean
        _TdsVersion = CUInt(BitConverter.ToInt32(msg, 4)) And &HFFFFFFFFUI
        Dim packetSize As Integer = BitConverter.ToInt32(msg, 8)
        If packetSize >= 512 AndAlso packetSize <= 32767 Then _Tds.PacketSize = packetSize
        Dim field = Function(offset As Integer) As String
                        Dim ib As Integer = BitConverter.ToUInt16(msg, offset)
                        Dim cch As Integer = BitConverter.ToUInt16(msg, offset + 2)
                        Return Encoding.Unicode.GetString(msg, ib, cch * 2)
                    End Function
        HostName = field(36)
        Dim user As String = field(40)
        Dim ibPwd As Integer = BitConverter.ToUInt16(msg, 44)
        Dim pwdBytes(BitConverter.ToUInt16(msg, 46) * 2 - 1) As Byte
        For i As Integer = 0 To pwdBytes.Length - 1
            Dim x As Integer = msg(ibPwd + i) Xor &HA5
            pwdBytes(i) = CByte(((x And &HF) << 4) Or (x >> 4))
        Next
        Dim db As String = field(68)
        If db <> "" Then Database = db
        If (msg(25) And &H80) <> 0 Then
            ' Windows login: answer the NTLM NEGOTIATE inside the SPNEGO token with a CHALLENGE.
            Dim ib As Integer = BitConverter.ToUInt16(msg, 78)
            Dim cb As Integer = BitConverter.ToUInt16(msg, 80)
            Dim token(cb - 1) As Byte
            Array.Copy(msg, ib, token, 0, cb)
            reply.SspiToken(Ntlm.ChallengeFor(token))
            Return True
        End If
        If Not Program.Catalog.CheckLogin(user, Encoding.Unicode.GetString(pwdBytes)) Then
            reply.Info(True, 18456, 14, "Login failed for user '" & user & "'.", Program.ServerName)
            reply.Done(&H2, 0)
            Return False
        End If
        Return Complete(user, reply)
    End Function

    Private Function Authenticate(ByVal msg() As Byte, ByVal reply As TdsWriter) As Boolean
        Dim user As String = Ntlm.UserOf(msg)
        If user Is Nothing Then
            reply.Info(True, 18452, 14, "Login failed. The login is from an untrusted domain and cannot be used with Windows authentication.", Program.ServerName)
            reply.Done(&H2, 0)
            Return False
        End If
        Return Complete(user, reply)
    End Function

    Private Function Complete(ByVal user As String, ByVal reply As TdsWriter) As Boolean
        ' Any login that gets this far can open any database that exists. SQL Server also requires
        ' the login to map to a user in that database, and fails the login with 4060 otherwise.
        If Not Program.Catalog.Exists(Database) Then
            reply.Info(True, 4060, 11, "Cannot open database """ & Database & """ requested by the login. The login failed.", Program.ServerName)
            reply.Done(&H2, 0)
            Return False
        End If
        LoginName = user
        Engine = New Engine(Me)
        reply.EnvChange(1, Database, "master")
        reply.EnvChangeBytes(7, TdsWriter.Collation, New Byte() {})
        reply.EnvChange(4, CStr(_Tds.PacketSize), "4096")
        reply.LoginAck(_TdsVersion)
        reply.Done(0, 0)
        Return True
    End Function
End Class

''' <summary>The NTLM messages inside SPNEGO tokens, as far as a sign-in stand-in needs them.</summary>
Public Module Ntlm
    Private ReadOnly Signature() As Byte = Encoding.ASCII.GetBytes("NTLMSSP" & ChrW(0))
    Private ReadOnly NtlmOid() As Byte = {&H6, &HA, &H2B, &H6, &H1, &H4, &H1, &H82, &H37, &H2, &H2, &HA}

    Private Function Find(ByVal token() As Byte) As Integer
        For i As Integer = 0 To token.Length - Signature.Length
            If token.Skip(i).Take(Signature.Length).SequenceEqual(Signature) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The SPNEGO response (accept-incomplete) holding an NTLM CHALLENGE for the NEGOTIATE in token.</summary>
    Public Function ChallengeFor(ByVal token() As Byte) As Byte()
        Dim n As Integer = Find(token)
        Dim clientFlags As UInteger = If(n >= 0, BitConverter.ToUInt32(token, n + 12), &H2088207UI)
        ' Unicode, request target, NTLM, always sign, extended session security, 128, 56, key
        ' exchange, sign and seal as the client asked; target type domain and target info set.
        Dim flags As UInteger = (clientFlags And &HE2088235UI) Or &H810000UI Or &H1UI
        Dim domain() As Byte = Encoding.Unicode.GetBytes("SQLSTUB")
        Dim computer() As Byte = Encoding.Unicode.GetBytes(Program.ServerName.ToUpperInvariant())
        Dim info As New List(Of Byte)
        Dim av = Sub(id As Integer, value() As Byte)
                     info.AddRange(BitConverter.GetBytes(CUShort(id)))
                     info.AddRange(BitConverter.GetBytes(CUShort(value.Length)))
                     info.AddRange(value)
                 End Sub
        av(2, domain)
        av(1, computer)
        av(4, domain)
        av(3, computer)
        av(7, BitConverter.GetBytes(DateTime.UtcNow.ToFileTimeUtc()))
        av(0, New Byte() {})
        Dim challenge(7) As Byte
        Dim rnd As New Random()
        rnd.NextBytes(challenge)
        Dim m As New List(Of Byte)
        m.AddRange(Signature)
        m.AddRange(BitConverter.GetBytes(2))
        m.AddRange(BitConverter.GetBytes(CUShort(domain.Length)))
        m.AddRange(BitConverter.GetBytes(CUShort(domain.Length)))
        m.AddRange(BitConverter.GetBytes(56))
        m.AddRange(BitConverter.GetBytes(flags))
        m.AddRange(challenge)
        m.AddRange(New Byte(7) {})
        m.AddRange(BitConverter.GetBytes(CUShort(info.Count)))
        m.AddRange(BitConverter.GetBytes(CUShort(info.Count)))
        m.AddRange(BitConverter.GetBytes(56 + domain.Length))
        m.AddRange(New Byte() {6, 1, &HB1, &H1D, 0, 0, 0, 15})
        m.AddRange(domain)
        m.AddRange(info)
        ' NegTokenResp ::= [1] SEQUENCE { [0] negState accept-incomplete, [1] supportedMech, [2] responseToken }
        Dim seq As New List(Of Byte)
        seq.AddRange(New Byte() {&HA0, 3, &HA, 1, 1})
        seq.AddRange(Der(&HA1, NtlmOid))
        seq.AddRange(Der(&HA2, Der(&H4, m.ToArray())))
        Return Der(&HA1, Der(&H30, seq.ToArray()))
    End Function

    Private Function Der(ByVal tag As Byte, ByVal content() As Byte) As Byte()
        Dim b As New List(Of Byte) From {tag}
        If content.Length < 128 Then
            b.Add(CByte(content.Length))
        ElseIf content.Length < 256 Then
            b.AddRange({&H81, CByte(content.Length)})
        Else
            b.AddRange({&H82, CByte(content.Length >> 8), CByte(content.Length And &HFF)})
        End If
        b.AddRange(content)
        Return b.ToArray()
    End Function

    ''' <summary>DOMAIN\user from the NTLM AUTHENTICATE in token; Nothing when there is none.</summary>
    Public Function UserOf(ByVal token() As Byte) As String
        Dim n As Integer = Find(token)
        If n < 0 OrElse BitConverter.ToInt32(token, n + 8) <> 3 Then Return Nothing
        Dim field = Function(offset As Integer) As String
                        Dim len As Integer = BitConverter.ToUInt16(token, n + offset)
                        Dim at As Integer = BitConverter.ToInt32(token, n + offset + 4)
                        Return Encoding.Unicode.GetString(token, n + at, len)
                    End Function
        Dim domain As String = field(28)
        Dim user As String = field(36)
        Return If(domain = "", user, domain & "\" & user)
    End Function
End Module
