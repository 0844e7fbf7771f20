' SQL Server stand-in: runs what a client sends on the SQLite file of the session's database.
' The catalogue views (sysdatabases, sysobjects, syscolumns, systypes), the system procedures
' the programs call (sp_helptext, sp_who, sp_addextendedproperty, fn_listextendedproperty),
' procedures and functions (kept as text), CREATE/DROP DATABASE, BACKUP and RESTORE are answered
' here from the stored data; any other statement goes to SQLite after a few T-SQL rewrites.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class Engine
    Private ReadOnly _Session As Session
    Private _Db As SqliteConnection
    Private _InTransaction As Boolean
    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    ' SQL Server type names with their xtype and length, as systypes lists them; sysname, a user
    ' type, shares nvarchar's xtype and has its own xusertype (the others' xusertype is their xtype).
    Private Shared ReadOnly Types As String() = {"bigint 127 8", "binary 173 8000", "bit 104 1", "char 175 8000", "datetime 61 8",
        "decimal 106 17", "float 62 8", "image 34 16", "int 56 4", "money 60 8", "nchar 239 8000", "ntext 99 16", "numeric 108 17",
        "nvarchar 231 8000", "real 59 4", "smalldatetime 58 4", "smallint 52 2", "smallmoney 122 4", "text 35 16", "tinyint 48 1",
        "uniqueidentifier 36 16", "varbinary 165 8000", "varchar 167 8000", "sysname 231 256 256"}

    Public Sub New(ByVal session As Session)
        _Session = session
        OpenDatabase()
    End Sub

    Private Sub OpenDatabase()
        _Db = Catalog.Open(Program.Catalog.DataFile(_Session.Database))
        Exec("CREATE TABLE IF NOT EXISTS __routines(name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, body TEXT)")
        Exec("CREATE TABLE IF NOT EXISTS __extprops(tablename TEXT, columnname TEXT, name TEXT, value TEXT)")
        Exec("ATTACH DATABASE @f AS cat", "@f", Program.Catalog.MasterFile)
        Exec("CREATE TEMP VIEW sysdatabases AS SELECT name, filename, rowid AS dbid FROM cat.__databases")
        Exec("CREATE TEMP TABLE systypes(name TEXT, xtype INT, length INT, xusertype INT)")
        For Each t As String In Types
            Dim p() As String = t.Split(" "c)
            Exec("INSERT INTO temp.systypes VALUES (@n, @x, @l, @u)", "@n", p(0), "@x", CInt(p(1)), "@l", CInt(p(2)), "@u", CInt(If(p.Length = 4, p(3), p(1))))
        Next
        ' Only tables, views and routines from __routines appear. SQL Server's sysobjects also
        ' lists system tables, constraints and triggers, so a filter on xtype 'S', 'PK' or 'TR'
        ' finds nothing here.
        Exec("CREATE TEMP VIEW sysobjects AS " &
             "SELECT name, rowid AS id, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS xtype, 1 AS uid, " &
             "CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type, 0 AS category FROM main.sqlite_master " &
             "WHERE type IN ('table', 'view') AND name NOT LIKE '\_\_%' ESCAPE '\' AND name NOT LIKE 'sqlite%' " &
             "UNION ALL SELECT name, 1000000 + rowid, type, 1, type, 0 FROM main.__routines")
        ' A size in parentheses becomes the length, doubled for nchar and nvarchar, so
        ' nvarchar(50) gives 100 as on SQL Server. But decimal(10,2) gives 10, not 9, and (max)
        ' gives 0, not -1.
        Exec("CREATE TEMP VIEW syscolumns AS SELECT m.rowid AS id, p.name AS name, p.cid + 1 AS colorder, " &
             "COALESCE((SELECT t.xtype FROM temp.systypes t WHERE lower(p.type) LIKE t.name || '%' ORDER BY length(t.name) DESC LIMIT 1), 231) AS xtype, " &
             "COALESCE((SELECT t.xusertype FROM temp.systypes t WHERE lower(p.type) LIKE t.name || '%' ORDER BY length(t.name) DESC LIMIT 1), 231) AS xusertype, " &
             "CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) * (CASE WHEN lower(p.type) LIKE 'n%char%' THEN 2 ELSE 1 END) " &
             "ELSE COALESCE((SELECT t.length FROM temp.systypes t WHERE lower(p.type) LIKE t.name || '%' ORDER BY length(t.name) DESC LIMIT 1), 0) END AS length " &
             "FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table', 'view')")
    End Sub

    Public Sub Close()
        If _Db IsNot Nothing Then _Db.Dispose()
    End Sub

    Private Function Exec(ByVal sql As String, ParamArray ByVal nameValues() As Object) As Object
        Return Catalog.Exec(_Db, sql, nameValues)
    End Function

#Region "requests"
    Public Sub Batch(ByVal msg() As Byte, ByVal reply As TdsWriter)
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        Execute(Encoding.Unicode.GetString(msg, r.Pos, msg.Length - r.Pos), New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), reply)
    End Sub

    ''' <summary>RPC: sp_executesql (statement, declarations, then the named values) or a procedure by name.</summary>
    Public Sub Rpc(ByVal msg() As Byte, ByVal reply As TdsWriter)
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        Dim nameLength As Integer = r.U16()
        Dim procName As String = If(nameLength = &HFFFF, "#" & r.U16(), r.UnicodeChars(nameLength))
        r.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.Pos < msg.Length
            Dim name As String = r.BVarChar()
            r.U8()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' Other procedure ids, such as sp_prepare's, become 'EXEC #id', which the EXEC pattern
        ' does not match, so SQLite rejects the text where SQL Server would run the call.
        If procName = "#10" OrElse procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The declaration string is skipped, so each value keeps the type it arrived in,
            ' instead of being converted to its declared type as SQL Server does.
            For Each p In values.Skip(2)
                params(p.Key) = p.Value
            Next
            Execute(CStr(values(0).Value), params, reply)
        Else
            For Each p In values
                params(p.Key) = p.Value
            Next
            Execute("EXEC " & procName & " " & String.Join(", ", values.Select(Function(p) p.Key)), params, reply)
        End If
    End Sub

    ''' <summary>One RPC parameter value: TYPE_INFO, then the value in that type.</summary>
    Private Shared Function ReadValue(ByVal r As TdsReader) As Object
        Dim type As Byte = r.U8()
        Select Case type
            Case &HE7, &HEF, &HA7, &HAF
                Dim maxLength As Integer = r.U16()
                ' Single-byte text is decoded as code page 1252 whatever these collation bytes
                ' say, where SQL Server uses the collation's code page.
                r.Take(5)
                Dim enc As Encoding = If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Encoding.GetEncoding(1252))
                If maxLength = &HFFFF Then Return ReadPlp(r, enc)
                Dim len As Integer = r.U16()
                If len = &HFFFF Then Return DBNull.Value
                Return enc.GetString(r.Take(len))
            Case &HA5, &HAD
                Dim maxLength As Integer = r.U16()
                If maxLength = &HFFFF Then
                    Dim s As String = ReadPlp(r, Encoding.GetEncoding(28591))
                    If s Is Nothing Then Return DBNull.Value
                    Return Encoding.GetEncoding(28591).GetBytes(s)
                End If
                Dim len As Integer = r.U16()
                If len = &HFFFF Then Return DBNull.Value
                Return r.Take(len)
            Case &H26, &H68, &H6D, &H6F
                r.U8()
                Dim len As Integer = r.U8()
                If len = 0 Then Return DBNull.Value
                Dim b() As Byte = r.Take(len)
                Select Case type
                    Case &H26 : Return If(len = 1, CLng(b(0)), If(len = 2, CLng(BitConverter.ToInt16(b, 0)), If(len = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case Else : Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) / 0.3)
                End Select
            Case &H6A, &H6C
                r.U8()
                r.U8()
                Dim scale As Integer = r.U8()
                Dim len As Integer = r.U8()
                If len = 0 Then Return DBNull.Value
                Dim sign As Byte = r.U8()
                Dim b() As Byte = r.Take(len - 1)
                Dim v As Decimal = CDec(New Numerics.BigInteger(b.Concat(New Byte() {0}).ToArray())) / CDec(10 ^ scale)
                Return If(sign = 0, -v, v)
            ' Types such as uniqueidentifier, money and datetime2 are refused here, though SQL
            ' Server accepts them.
            Case Else
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    Private Shared Function ReadPlp(ByVal r As TdsReader, ByVal enc As Encoding) As String
        Dim total As Long = BitConverter.ToInt64(r.Take(8), 0)
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim chunk As Integer = r.I32()
            If chunk = 0 Then Exit Do
            ms.Write(r.Take(chunk), 0, chunk)
        Loop
        Return enc.GetString(ms.ToArray())
    End Function

    ''' <summary>Transaction manager request: 5 begin, 7 commit, 8 rollback.</summary>
    Public Sub TransactionRequest(ByVal msg() As Byte, ByVal reply As TdsWriter)
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        Dim request As Integer = r.U16()
        Dim descriptor() As Byte = BitConverter.GetBytes(CLng(_Session.Spid))
        Try
            ' A second begin fails in SQLite where SQL Server nests it. Other request types, a
            ' savepoint among them, get a plain DONE with no effect.
            Select Case request
                Case 5
                    Exec("BEGIN")
                    _InTransaction = True
                    reply.EnvChangeBytes(8, descriptor, New Byte() {})
                Case 7, 8
                    If _InTransaction Then Exec(If(request = 7, "COMMIT", "ROLLBACK"))
                    _InTransaction = False
                    reply.EnvChangeBytes(CByte(If(request = 7, 9, 10)), New Byte() {}, descriptor)
            End Select
            reply.Done(0, 0)
        Catch ex As Exception
            SendError(ex, reply)
        End Try
    End Sub
#End Region

#Region "statements"
    Private Sub Execute(ByVal sql As String, ByVal params As Dictionary(Of String, Object), ByVal reply As TdsWriter)
        Try
            Dim text As String = sql.Trim().TrimEnd(";"c).Trim()
            Dim m As Match
            ' Only the bare forms match. A CREATE DATABASE with ON or COLLATE, a BACKUP with a
            ' WITH clause, or a RESTORE with REPLACE or a single MOVE falls through to SQLite and
            ' fails there, where SQL Server accepts them.
            m = Regex.Match(text, "^CREATE\s+DATABASE\s+(\S+)$", Opts)
            If m.Success Then CreateDatabase(Name(m.Groups(1).Value, params)) : reply.Done(0, 0) : Return
            m = Regex.Match(text, "^DROP\s+DATABASE\s+(\S+)$", Opts)
            If m.Success Then DropDatabase(Name(m.Groups(1).Value, params)) : reply.Done(0, 0) : Return
            m = Regex.Match(text, "^BACKUP\s+DATABASE\s+(\S+)\s+TO\s+DISK\s*=\s*(\S+)$", Opts)
            If m.Success Then Backup(Name(m.Groups(1).Value, params), CStr(Value(m.Groups(2).Value, params))) : reply.Done(0, 0) : Return
            m = Regex.Match(text, "^RESTORE\s+FILELISTONLY\s+FROM\s+DISK\s*=\s*(\S+)(\s+WITH\s+FILE\s*=\s*1)?$", Opts)
            If m.Success Then Query("SELECT logicalname AS LogicalName, physicalname AS PhysicalName, type AS Type FROM bak.__backup ORDER BY type", params, reply, CStr(Value(m.Groups(1).Value, params))) : Return
            m = Regex.Match(text, "^RESTORE\s+DATABASE\s+(\S+)\s+FROM\s+DISK\s*=\s*(\S+)(\s+WITH\s+MOVE\s+(\S+)\s+TO\s+(\S+)\s*,\s*MOVE\s+(\S+)\s+TO\s+(\S+))?$", Opts)
            If m.Success Then
                Dim moves As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If m.Groups(3).Success Then
                    moves(CStr(Value(m.Groups(4).Value, params))) = CStr(Value(m.Groups(5).Value, params))
                    moves(CStr(Value(m.Groups(6).Value, params))) = CStr(Value(m.Groups(7).Value, params))
                End If
                Restore(Name(m.Groups(1).Value, params), CStr(Value(m.Groups(2).Value, params)), moves)
                reply.Done(0, 0)
                Return
            End If
            m = Regex.Match(text, "^CREATE\s+(PROC|PROCEDURE|FUNCTION)\s+((\[?dbo\]?\.)?(\[[^\]]+\]|[^\s(]+))", Opts)
            If m.Success Then
                ' RETURNS @t TABLE does not match, so a multi-statement table function is kept as
                ' 'FN' where SQL Server lists 'TF'. The text is stored unparsed.
                Dim kind As String = If(m.Groups(1).Value.ToUpper() = "FUNCTION", If(Regex.IsMatch(text, "RETURNS\s+TABLE", Opts), "IF", "FN"), "P")
                ' An existing name breaks the primary key and comes back as SQLite's constraint
                ' message with number 50000, where SQL Server gives 2714.
                Exec("INSERT INTO __routines VALUES (@n, @t, @b)", "@n", Unquote(m.Groups(4).Value), "@t", kind, "@b", sql)
                reply.Done(0, 0)
                Return
            End If
            m = Regex.Match(text, "^DROP\s+(PROC|PROCEDURE|FUNCTION)\s+(\[?dbo\]?\.)?(\S+)$", Opts)
            If m.Success Then
                If CInt(Exec("SELECT count(*) FROM __routines WHERE name = @n", "@n", Unquote(m.Groups(3).Value))) = 0 Then Throw New StandInException(3701, "Cannot drop the procedure '" & Unquote(m.Groups(3).Value) & "', because it does not exist or you do not have permission.")
                Exec("DELETE FROM __routines WHERE name = @n", "@n", Unquote(m.Groups(3).Value))
                reply.Done(0, 0)
                Return
            End If
            m = Regex.Match(text, "^EXEC(UTE)?\s+(\[?dbo\]?\.)?(\w+)\s*(.*)$", Opts)
            If m.Success Then ExecProcedure(m.Groups(3).Value, Arguments(m.Groups(4).Value, params), params, reply) : Return
            Query(Rewrite(sql), params, reply)
        Catch ex As Exception
            SendError(ex, reply)
        End Try
    End Sub

    ''' <summary>The T-SQL forms that SQLite lacks, turned into SQLite's.</summary>
    Private Shared Function Rewrite(ByVal sql As String) As String
        sql = Regex.Replace(sql, "(\[dbo\]|\bdbo)\.", "", Opts)
        ' Only TOP 100 PERCENT is removed. Any other TOP reaches SQLite unchanged and fails there
        ' as a syntax error.
        sql = Regex.Replace(sql, "\bTOP\s+100\s+PERCENT\s+", "", Opts)
        sql = Regex.Replace(sql, "(?<![\w'])N'", "'")
        sql = Regex.Replace(sql, "@@VERSION\b", "('Microsoft SQL Server stand-in on SQLite ' || sqlite_version())", Opts)
        sql = Regex.Replace(sql, "::fn_listextendedproperty\s*\(([^)]*)\)", AddressOf ListExtendedProperty, Opts)
        Return sql
    End Function

    ' fn_listextendedproperty(name, 'user', 'dbo', 'table', table, 'column', column): DEFAULT or
    ' NULL matches any.
    Private Shared Function ListExtendedProperty(ByVal m As Match) As String
        ' The type arguments are not read, and objtype is always 'COLUMN'. With the column
        ' argument DEFAULT, every stored property of the table comes back labelled COLUMN, where
        ' SQL Server would list the table's own properties with objtype 'TABLE'.
        Dim a() As String = m.Groups(1).Value.Split(","c).Select(Function(s) s.Trim()).ToArray()
        Dim arg = Function(i As Integer) As String
                      If i >= a.Length OrElse a(i).ToUpper() = "DEFAULT" OrElse a(i).ToUpper() = "NULL" Then Return "NULL"
                      Return a(i)
                  End Function
        Return "(SELECT 'COLUMN' AS objtype, columnname AS objname, name, value FROM __extprops WHERE " &
            "(" & arg(0) & " IS NULL OR name = " & arg(0) & ") AND (" & arg(4) & " IS NULL OR tablename = " & arg(4) & ") AND " &
            "(" & arg(6) & " IS NULL OR columnname = " & arg(6) & "))"
    End Function

    ''' <summary>Runs sql on SQLite and sends each result set; attachFile is opened as "bak" for it.</summary>
    Private Sub Query(ByVal sql As String, ByVal params As Dictionary(Of String, Object), ByVal reply As TdsWriter, Optional ByVal attachFile As String = Nothing)
        If attachFile IsNot Nothing Then
            If Not File.Exists(Catalog.ToLocalPath(attachFile)) Then Throw New StandInException(3201, "Cannot open backup device '" & attachFile & "'. Operating system error 2(The system cannot find the file specified.).")
            Exec("ATTACH DATABASE @f AS bak", "@f", Catalog.ToLocalPath(attachFile))
        End If
        Try
            Using cmd As New SqliteCommand(sql, _Db)
                For Each p In params
                    If Regex.IsMatch(sql, Regex.Escape(p.Key) & "\b", RegexOptions.IgnoreCase) Then cmd.Parameters.AddWithValue(p.Key, p.Value)
                Next
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then SendResult(rd, reply)
                    Loop While rd.NextResult()
                    reply.Done(&H10, Math.Max(rd.RecordsAffected, 0))
                End Using
            End Using
        Finally
            If attachFile IsNot Nothing Then Exec("DETACH DATABASE bak")
        End Try
    End Sub

    Private Shared Sub SendResult(ByVal rd As SqliteDataReader, ByVal reply As TdsWriter)
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim values(rd.FieldCount - 1) As Object
            For i As Integer = 0 To rd.FieldCount - 1
                Try
                    values(i) = rd.GetValue(i)
                Catch ex As Exception
                    values(i) = Convert.ToString(rd.GetString(i))
                End Try
            Next
            rows.Add(values)
        End While
        Dim columns As New List(Of ResultColumn)
        For i As Integer = 0 To rd.FieldCount - 1
            Dim c As New ResultColumn With {.Name = rd.GetName(i)}
            Dim declared As String = If(rd.GetDataTypeName(i), "").ToLowerInvariant()
            Dim sample As Object = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v))
            If declared.Contains("bigint") Then
                c.Kind = ColumnKind.Int64
            ElseIf declared.Contains("int") Then
                c.Kind = ColumnKind.Int32
            ElseIf declared = "bit" OrElse declared = "boolean" Then
                c.Kind = ColumnKind.Bit
            ElseIf declared.Contains("money") OrElse declared.StartsWith("decimal") OrElse declared.StartsWith("numeric") Then
                c.Kind = ColumnKind.Decimal
                Dim sm As Match = Regex.Match(declared, ",\s*(\d+)")
                c.Scale = If(declared.Contains("money"), 4, If(sm.Success, CInt(sm.Groups(1).Value), 0))
            ElseIf declared.Contains("float") OrElse declared.Contains("real") OrElse declared.Contains("double") Then
                c.Kind = ColumnKind.Float
            ElseIf declared.Contains("date") OrElse declared.Contains("time") Then
                c.Kind = ColumnKind.DateTime
            ElseIf declared.Contains("binary") OrElse declared.Contains("blob") OrElse declared.Contains("image") Then
                c.Kind = ColumnKind.Binary
            ElseIf declared = "" OrElse declared = "integer" Then
                If TypeOf sample Is Long OrElse TypeOf sample Is Integer Then
                    c.Kind = ColumnKind.Int64
                ElseIf TypeOf sample Is Double Then
                    c.Kind = ColumnKind.Float
                ElseIf TypeOf sample Is Byte() Then
                    c.Kind = ColumnKind.Binary
                End If
            End If
            If c.Kind = ColumnKind.Text Then c.Max = rows.Any(Function(r) r(i) IsNot Nothing AndAlso Convert.ToString(r(i)).Length > 4000)
            columns.Add(c)
        Next
        reply.ResultSet(columns, rows, &H11)
    End Sub

    Private Sub SendError(ByVal ex As Exception, ByVal reply As TdsWriter)
        Dim number As Integer = 50000
        Dim message As String = ex.Message
        If TypeOf ex Is StandInException Then
            number = CType(ex, StandInException).Number
        Else
            ' SQLite's "SQLite error" heading is left out; its wording follows.
            message = Regex.Replace(message, "^SQLite error\s*", "").Trim()
            ' Other SQLite errors, syntax errors included, keep 50000, where SQL Server would give
            ' a specific number such as 102.
            Dim m As Match = Regex.Match(message, "no such (table|view): (?:\w+\.)?(\S+)")
            If m.Success Then
                number = 208
                message = "Invalid object name '" & m.Groups(2).Value & "'."
            End If
        End If
        ' Every error goes out at severity 16, though SQL Server gives some of these numbers
        ' another class: 11 for 3701 and 15 for 137.
        reply.Info(True, number, 16, message, Program.ServerName)
        reply.Done(&H2, 0)
    End Sub

    ''' <summary>A name as written ([x], x, 'x' or @param); SQL Server refuses an empty one.</summary>
    Private Shared Function Name(ByVal token As String, ByVal params As Dictionary(Of String, Object)) As String
        Dim db As String = Unquote(CStr(Value(token, params)))
        If db = "" Then Throw New StandInException(1038, "An object or column name is missing or empty.")
        Return db
    End Function

    Private Shared Function Unquote(ByVal s As String) As String
        If s.StartsWith("[") AndAlso s.EndsWith("]") Then Return s.Substring(1, s.Length - 2).Replace("]]", "]")
        Return s
    End Function

    ''' <summary>A value as written: @param, 'text', N'text', a number, DEFAULT or NULL (Nothing), or a bare name.</summary>
    Private Shared Function Value(ByVal token As String, ByVal params As Dictionary(Of String, Object)) As Object
        token = token.Trim()
        If token.StartsWith("@") Then
            If Not params.ContainsKey(token) Then Throw New StandInException(137, "Must declare the scalar variable """ & token & """.")
            Return If(IsDBNull(params(token)), Nothing, params(token))
        End If
        If token.StartsWith("N'", StringComparison.OrdinalIgnoreCase) Then token = token.Substring(1)
        If token.StartsWith("'") AndAlso token.EndsWith("'") AndAlso token.Length >= 2 Then Return token.Substring(1, token.Length - 2).Replace("''", "'")
        If token.ToUpper() = "DEFAULT" OrElse token.ToUpper() = "NULL" Then Return Nothing
        Return token
    End Function

    ''' <summary>The arguments of EXEC: positional or @name = value, values as Value reads them.</summary>
    Private Shared Function Arguments(ByVal text As String, ByVal params As Dictionary(Of String, Object)) As List(Of KeyValuePair(Of String, Object))
        Dim list As New List(Of KeyValuePair(Of String, Object))
        For Each m As Match In Regex.Matches(text, "\s*(?:(@\w+)\s*=\s*)?(N?'(?:[^']|'')*'|[^,]+)\s*(,|$)", Opts)
            If m.Groups(2).Value.Trim() = "" Then Continue For
            list.Add(New KeyValuePair(Of String, Object)(m.Groups(1).Value, Value(m.Groups(2).Value, params)))
        Next
        Return list
    End Function
#End Region

#Region "system procedures"
    Private Sub ExecProcedure(ByVal proc As String, ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal params As Dictionary(Of String, Object), ByVal reply As TdsWriter)
        Dim arg = Function(i As Integer, name As String) As String
                      Dim named = args.Where(Function(a) a.Key.Equals(name, StringComparison.OrdinalIgnoreCase)).ToList()
                      If named.Count > 0 Then Return CStr(named(0).Value)
                      If i < args.Count AndAlso args(i).Key = "" Then Return CStr(args(i).Value)
                      Return Nothing
                  End Function
        Select Case proc.ToLowerInvariant()
            Case "sp_helptext"
                Dim objname As String = Unquote(arg(0, "@objname"))
                Dim body As Object = Exec("SELECT body FROM __routines WHERE name = @n UNION ALL SELECT sql FROM main.sqlite_master WHERE type = 'view' AND name = @n COLLATE NOCASE", "@n", objname)
                If body Is Nothing Then Throw New StandInException(15197, "There is no text for object '" & objname & "'.")
                Dim lines As New List(Of String)
                For Each m As Match In Regex.Matches(CStr(body), "[^\n]*\n|[^\n]+$")
                    lines.Add(m.Value)
                Next
                Rows("Text", lines.Select(Function(l) New Object() {l}), reply)
            Case "sp_who"
                Rows("spid ecid status loginame hostname blk dbname cmd request_id",
                     Program.Sessions.Where(Function(s) s.Engine IsNot Nothing AndAlso s.Connected).Select(Function(s) New Object() {s.Spid, 0, If(s Is _Session, "runnable", "sleeping"), s.LoginName, s.HostName, "0", s.Database, If(s Is _Session, "SELECT", "AWAITING COMMAND"), 0}), reply)
            Case "sp_addextendedproperty"
                Exec("INSERT INTO __extprops VALUES (@t, @c, @n, @v)", "@t", arg(5, "@level1name"), "@c", arg(7, "@level2name"), "@n", arg(0, "@name"), "@v", arg(1, "@value"))
                reply.Done(0, 0)
            Case Else
                Dim body As Object = Exec("SELECT body FROM __routines WHERE name = @n AND type = 'P'", "@n", proc)
                If body Is Nothing Then Throw New StandInException(2812, "Could not find stored procedure '" & proc & "'.")
                ' A stored procedure runs the statements after AS, with its arguments bound to its parameters.
                Dim m As Match = Regex.Match(CStr(body), "^\s*CREATE\s+PROC(?:EDURE)?\s+\S+\s*(.*?)\bAS\b\s*(.*)$", Opts)
                Dim names As List(Of String) = Regex.Matches(m.Groups(1).Value, "@\w+").Cast(Of Match).Select(Function(x) x.Value).ToList()
                Dim bound As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' Defaults in the parameter list are not applied. DEFAULT or NULL binds DBNull,
                ' and a parameter left out stays unbound, which SQLite reads as NULL.
                For i As Integer = 0 To args.Count - 1
                    bound(If(args(i).Key <> "", args(i).Key, names(i))) = If(args(i).Value, DBNull.Value)
                Next
                Query(Rewrite(Regex.Replace(m.Groups(2).Value, "^\s*BEGIN\b(.*)\bEND\s*;?\s*$", "$1", Opts)), bound, reply)
        End Select
    End Sub

    Private Shared Sub Rows(ByVal names As String, ByVal data As IEnumerable(Of Object()), ByVal reply As TdsWriter)
        Dim columns As New List(Of ResultColumn)
        Dim list As List(Of Object()) = data.ToList()
        For Each n As String In names.Split(" "c)
            Dim i As Integer = columns.Count
            columns.Add(New ResultColumn With {.Name = n, .Kind = If(list.Count > 0 AndAlso TypeOf list(0)(i) Is Integer, ColumnKind.Int32, ColumnKind.Text)})
        Next
        reply.ResultSet(columns, list, &H10)
    End Sub
#End Region

#Region "databases, backup and restore"
    Private Function InUse(ByVal db As String) As Boolean
        Return Program.Sessions.Any(Function(s) s IsNot _Session AndAlso s.Engine IsNot Nothing AndAlso s.Connected AndAlso s.Database.Equals(db, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub CreateDatabase(ByVal db As String)
        If Program.Catalog.Exists(db) Then Throw New StandInException(1801, "Database '" & db & "' already exists. Choose a different database name.")
        Dim file As String = Path.Combine(Program.Catalog.Folder, db & ".mdf")
        Using cn As SqliteConnection = Catalog.Open(file)
            Catalog.Exec(cn, "CREATE TABLE IF NOT EXISTS __routines(name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, body TEXT)")
        End Using
        IO.File.WriteAllText(Catalog.LogFileOf(file), "")
        Program.Catalog.Register(db, file)
    End Sub

    Private Sub DropDatabase(ByVal db As String)
        Dim file As String = Program.Catalog.DataFile(db)
        If file Is Nothing Then Throw New StandInException(3701, "Cannot drop the database '" & db & "', because it does not exist or you do not have permission.")
        If db.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New StandInException(3708, "Cannot drop the database 'master' because it is a system database.")
        If InUse(db) OrElse _Session.Database.Equals(db, StringComparison.OrdinalIgnoreCase) Then Throw New StandInException(3702, "Cannot drop database """ & db & """ because it is currently in use.")
        Program.Catalog.Unregister(db)
        IO.File.Delete(file)
        IO.File.Delete(Catalog.LogFileOf(file))
    End Sub

    ''' <summary>The backup is a SQLite copy of the database with its file list in table __backup.</summary>
    Private Sub Backup(ByVal db As String, ByVal disk As String)
        Dim file As String = Program.Catalog.DataFile(db)
        If file Is Nothing Then Throw New StandInException(911, "Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
        Dim target As String = Catalog.ToLocalPath(disk)
        ' An existing backup file is replaced, where SQL Server by default appends another backup
        ' set to it.
        If IO.File.Exists(target) Then IO.File.Delete(target)
        Using cn As SqliteConnection = Catalog.Open(file)
            Catalog.Exec(cn, "VACUUM INTO @f", "@f", target)
        End Using
        Using cn As SqliteConnection = Catalog.Open(target)
            Catalog.Exec(cn, "CREATE TABLE __backup(dbname TEXT, logicalname TEXT, physicalname TEXT, type TEXT)")
            Catalog.Exec(cn, "INSERT INTO __backup VALUES (@d, @d, @p, 'D')", "@d", db, "@p", Catalog.ToServerPath(file))
            Catalog.Exec(cn, "INSERT INTO __backup VALUES (@d, @l, @p, 'L')", "@d", db, "@l", db & "_log", "@p", Catalog.ToServerPath(Catalog.LogFileOf(file)))
        End Using
    End Sub

    Private Sub Restore(ByVal db As String, ByVal disk As String, ByVal moves As Dictionary(Of String, String))
        Dim source As String = Catalog.ToLocalPath(disk)
        If Not IO.File.Exists(source) Then Throw New StandInException(3201, "Cannot open backup device '" & disk & "'. Operating system error 2(The system cannot find the file specified.).")
        If InUse(db) Then Throw New StandInException(3101, "Exclusive access could not be obtained because the database is in use.")
        Dim dataFile As String = Nothing
        Dim logFile As String = Nothing
        Using cn As SqliteConnection = Catalog.Open(source)
            Using cmd As New SqliteCommand("SELECT logicalname, physicalname, type FROM __backup", cn)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim target As String = Catalog.ToLocalPath(If(moves.ContainsKey(rd.GetString(0)), moves(rd.GetString(0)), rd.GetString(1)))
                        If rd.GetString(2) = "D" Then dataFile = target Else logFile = target
                    End While
                End Using
            End Using
        End Using
        Dim old As String = Program.Catalog.DataFile(db)
        If old IsNot Nothing AndAlso old <> dataFile Then IO.File.Delete(old)
        ' No REPLACE check is made: a database already registered under the name is overwritten,
        ' where SQL Server can refuse with error 3154.
        IO.File.Copy(source, dataFile, True)
        Using cn As SqliteConnection = Catalog.Open(dataFile)
            Catalog.Exec(cn, "DROP TABLE __backup")
        End Using
        IO.File.WriteAllText(logFile, "")
        Program.Catalog.Register(db, dataFile)
    End Sub
#End Region

End Class

''' <summary>An error with the number SQL Server gives it.</summary>
Public Class StandInException
    Inherits Exception
    Public ReadOnly Number As Integer

    Public Sub New(ByVal number As Integer, ByVal message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class
