' SQL Server stand-in: the TDS 7.x wire format (packets, and the tokens of a server response).
' Written from the TDS specification for what Mono's SqlClient sends and reads.

''' <summary>Reads and writes whole TDS messages, each split into packets of the agreed size.</summary>
Public Class TdsStream
    Private ReadOnly _Stream As Stream
    Public PacketSize As Integer = 4096

    Public Sub New(ByVal s As Stream)
        _Stream = s
    End Sub

    ''' <summary>Reads one message (all packets up to end-of-message); Nothing when the client has gone.</summary>
    Public Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header(7) As Byte
            If Not ReadExactly(header, 8) Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim data(length - 9) As Byte
            If length > 8 AndAlso Not ReadExactly(data, length - 8) Then Return Nothing
            body.Write(data, 0, length - 8)
            If (header(1) And 1) = 1 Then Exit Do
        Loop
        Return body.ToArray()
    End Function

    Private Function ReadExactly(ByVal buffer() As Byte, ByVal count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = _Stream.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    Public Sub WriteMessage(ByVal type As Byte, ByVal data() As Byte)
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim chunk As Integer = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last As Boolean = offset + chunk >= data.Length
            Dim packet(chunk + 7) As Byte
            packet(0) = type
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((chunk + 8) >> 8)
            packet(3) = CByte((chunk + 8) And &HFF)
            ' Bytes 4 and 5 (the SPID) and byte 7 stay zero in every packet this stub sends,
            ' whereas a real SQL Server puts the session's SPID into each packet it sends.
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, chunk)
            _Stream.Write(packet, 0, packet.Length)
            offset += chunk
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
        _Stream.Flush()
    End Sub
End Class

''' <summary>Builds the token stream of one server response.</summary>
Public Class TdsWriter
    Private ReadOnly _Out As New MemoryStream
    Private ReadOnly _W As BinaryWriter
    ' Latin1_General_CI_AS; nvarchar values are UCS-2 whatever the collation says.
    Public Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        _W = New BinaryWriter(_Out)
    End Sub

    Public Function ToArray() As Byte()
        Return _Out.ToArray()
    End Function

    Public Sub Bytes(ByVal b() As Byte)
        _W.Write(b)
    End Sub

    Public Sub BVarChar(ByVal s As String)
        _W.Write(CByte(s.Length))
        _W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub USVarChar(ByVal s As String)
        _W.Write(CUShort(s.Length))
        _W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose body is prefixed with its 2-byte length.</summary>
    Private Sub Token(ByVal tokenType As Byte, ByVal body As Action(Of TdsWriter))
        Dim inner As New TdsWriter
        body(inner)
        Dim b() As Byte = inner.ToArray()
        _W.Write(tokenType)
        _W.Write(CUShort(b.Length))
        _W.Write(b)
    End Sub

    Public Sub EnvChange(ByVal changeType As Byte, ByVal newValue As String, ByVal oldValue As String)
        Token(&HE3, Sub(t)
                        t.Bytes({changeType})
                        t.BVarChar(newValue)
                        t.BVarChar(oldValue)
                    End Sub)
    End Sub

    Public Sub EnvChangeBytes(ByVal changeType As Byte, ByVal newValue() As Byte, ByVal oldValue() As Byte)
        Token(&HE3, Sub(t)
                        t.Bytes({changeType, CByte(newValue.Length)})
                        t.Bytes(newValue)
                        t.Bytes({CByte(oldValue.Length)})
                        t.Bytes(oldValue)
                    End Sub)
    End Sub

    Public Sub LoginAck(ByVal tdsVersion As UInteger)
        Token(&HAD, Sub(t)
                        t.Bytes({1, CByte(tdsVersion >> 24), CByte((tdsVersion >> 16) And &HFF), CByte((tdsVersion >> 8) And &HFF), CByte(tdsVersion And &HFF)})
                        t.BVarChar("Microsoft SQL Server")
                        t.Bytes({10, 0, 0, 0})
                    End Sub)
    End Sub

    Public Sub Info(ByVal isError As Boolean, ByVal number As Integer, ByVal severity As Byte, ByVal message As String, ByVal server As String)
        Token(If(isError, CByte(&HAA), CByte(&HAB)), Sub(t)
                                                          t._W.Write(number)
                                                          ' State is always 1 here, the procedure name is
                                                          ' empty and the line number is always 1, whereas a
                                                          ' real server reports where the message arose.
                                                          t.Bytes({1, severity})
                                                          t.USVarChar(message)
                                                          t.BVarChar(server)
                                                          t.BVarChar("")
                                                          t._W.Write(1)
                                                      End Sub)
    End Sub

    Public Sub SspiToken(ByVal token() As Byte)
        _W.Write(CByte(&HED))
        _W.Write(CUShort(token.Length))
        _W.Write(token)
    End Sub

    ''' <summary>DONE (0xFD); status 0x10 says rowCount is valid, 0x02 an error, 0x01 more results follow.</summary>
    Public Sub Done(ByVal status As UShort, ByVal rowCount As Long)
        _W.Write(CByte(&HFD))
        _W.Write(status)
        ' The current-command field has the same fixed value in every DONE, whatever statement
        ' ran, whereas a real server sends the code of the statement it finished.
        _W.Write(CUShort(&HC1))
        _W.Write(rowCount)
    End Sub

    Public Sub ColMetadata(ByVal columns As List(Of ResultColumn))
        _W.Write(CByte(&H81))
        _W.Write(CUShort(columns.Count))
        For Each c As ResultColumn In columns
            _W.Write(0)
            ' Every column gets the same fixed user type and flags, whereas a real server sends
            ' each column's own flags.
            _W.Write(CUShort(&H9))
            ' Binary and non-max text columns always declare 8000 bytes and decimals always
            ' declare precision 38, whereas a real server declares each column's own size and
            ' precision.
            Select Case c.Kind
                Case ColumnKind.Int32 : _W.Write(New Byte() {&H26, 4})
                Case ColumnKind.Int64 : _W.Write(New Byte() {&H26, 8})
                Case ColumnKind.Bit : _W.Write(New Byte() {&H68, 1})
                Case ColumnKind.Float : _W.Write(New Byte() {&H6D, 8})
                Case ColumnKind.Decimal : _W.Write(New Byte() {&H6A, 17, 38, CByte(c.Scale)})
                Case ColumnKind.DateTime : _W.Write(New Byte() {&H6F, 8})
                Case ColumnKind.Binary
                    _W.Write(CByte(&HA5))
                    _W.Write(CUShort(8000))
                Case Else
                    _W.Write(CByte(&HE7))
                    _W.Write(If(c.Max, CUShort(&HFFFF), CUShort(8000)))
                    _W.Write(Collation)
            End Select
            BVarChar(c.Name)
        Next
    End Sub

    Public Sub Row(ByVal columns As List(Of ResultColumn), ByVal values() As Object)
        _W.Write(CByte(&HD1))
        For i As Integer = 0 To columns.Count - 1
            Dim v As Object = values(i)
            Dim c As ResultColumn = columns(i)
            Dim isNull As Boolean = v Is Nothing OrElse IsDBNull(v)
            Select Case c.Kind
                Case ColumnKind.Int32, ColumnKind.Int64, ColumnKind.Bit, ColumnKind.Float, ColumnKind.DateTime, ColumnKind.Decimal
                    If isNull Then
                        _W.Write(CByte(0))
                        Continue For
                    End If
                    Select Case c.Kind
                        Case ColumnKind.Int32 : _W.Write(CByte(4)) : _W.Write(Convert.ToInt32(v))
                        Case ColumnKind.Int64 : _W.Write(CByte(8)) : _W.Write(Convert.ToInt64(v))
                        Case ColumnKind.Bit : _W.Write(CByte(1)) : _W.Write(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
                        Case ColumnKind.Float : _W.Write(CByte(8)) : _W.Write(Convert.ToDouble(v))
                        Case ColumnKind.DateTime
                            Dim d As DateTime = ToDate(v)
                            _W.Write(CByte(8))
                            _W.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                            _W.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                        Case ColumnKind.Decimal
                            Dim m As Decimal = Math.Round(Convert.ToDecimal(v, Globalization.CultureInfo.InvariantCulture), c.Scale)
                            Dim scaled As New Numerics.BigInteger(Math.Abs(m) * CDec(10 ^ c.Scale))
                            Dim raw() As Byte = scaled.ToByteArray()
                            _W.Write(CByte(17))
                            _W.Write(If(m < 0, CByte(0), CByte(1)))
                            Dim buf(15) As Byte
                            Array.Copy(raw, buf, Math.Min(raw.Length, 16))
                            _W.Write(buf)
                    End Select
                Case ColumnKind.Binary
                    If isNull Then
                        _W.Write(CUShort(&HFFFF))
                    Else
                        Dim b() As Byte = CType(v, Byte())
                        _W.Write(CUShort(b.Length))
                        _W.Write(b)
                    End If
                Case Else
                    Dim s() As Byte = If(isNull, Nothing, Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                    If c.Max Then
                        ' PLP: total length, one chunk, terminator.
                        If isNull Then
                            _W.Write(ULong.MaxValue)
                        Else
                            _W.Write(CULng(s.Length))
                            If s.Length > 0 Then
                                _W.Write(s.Length)
                                _W.Write(s)
                            End If
                            _W.Write(0)
                        End If
                    ElseIf isNull Then
                        _W.Write(CUShort(&HFFFF))
                    Else
                        _W.Write(CUShort(s.Length))
                        _W.Write(s)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>A whole result set: its columns, its rows, then DONE with doneStatus.</summary>
    Public Sub ResultSet(ByVal columns As List(Of ResultColumn), ByVal rows As List(Of Object()), ByVal doneStatus As UShort)
        ColMetadata(columns)
        For Each r As Object() In rows
            Row(columns, r)
        Next
        Done(doneStatus, rows.Count)
    End Sub

    Public Shared Function ToDate(ByVal v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CType(v, DateTime)
        Return DateTime.Parse(Convert.ToString(v), Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

Public Enum ColumnKind
    Text
    Int32
    Int64
    Bit
    Float
    [Decimal]
    DateTime
    Binary
End Enum

Public Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    Public Scale As Integer
    Public Max As Boolean
End Class

''' <summary>Reads the little-endian fields of a client message.</summary>
Public Class TdsReader
    Public ReadOnly Data() As Byte
    Public Pos As Integer

    Public Sub New(ByVal data() As Byte, Optional ByVal pos As Integer = 0)
        Me.Data = data
        Me.Pos = pos
    End Sub

    Public Function U8() As Byte
        Pos += 1
        Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function Take(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function
    Public Function UnicodeChars(ByVal n As Integer) As String
        Return Encoding.Unicode.GetString(Take(n * 2))
    End Function
    Public Function BVarChar() As String
        Return UnicodeChars(U8())
    End Function

    ''' <summary>Skips ALL_HEADERS and returns the transaction descriptor in it, if any.</summary>
    Public Function SkipAllHeaders() As Long
        Dim start As Integer = Pos
        Dim total As Integer = I32()
        Dim descriptor As Long = 0
        While Pos < start + total
            Dim headerLength As Integer = I32()
            Dim headerType As Integer = U16()
            If headerType = 2 Then descriptor = BitConverter.ToInt64(Data, Pos)
            Pos += headerLength - 6
        End While
        Return descriptor
    End Function
End Class
