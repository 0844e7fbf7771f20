' Data-access helpers for spreadsheets and SQL Server. HXlsReader opens an OleDb connection to a
' workbook from a constructor and fills DataTables from sheets, cell ranges or named ranges until
' Close ends it; provider settings are loaded through HSerialize and saved back through it in that
' order. HSql is a set of shared functions over a caller-supplied SqlConnection that build
' connection strings, create or drop databases, tables and views, test existence through the
' system catalogue, and run statements; most of them catch errors, hand them to HDialog, and
' return False. HDb turns values read from data rows into typed values, with a fallback for
' DBNull.
Imports Jaltazo.Forms.Dialog

Namespace Data
Public Class HXlsWriter

End Class

Public Class HXlsReader
    Private XlsFileName As String
    ''' <summary>
    ''' Holds the provider and extended-properties settings used to build the connection string; it
    ''' is filled by HSerialize.Deserialize in the constructor and passed to HSerialize.Serialize in
    ''' Close.
    ''' </summary>
    Private ParamExcel As New Parameter.HExcel
    Private cn As New System.Data.OleDb.OleDbConnection

    ''' <summary>
    ''' Callers must construct, then read, then call Close. Any failure in loading settings or
    ''' opening goes to HDialog.MessageError and the constructor still returns, so the connection
    ''' may not be open for later reads.
    ''' </summary>
    Public Sub New(ByVal FileName As String, Optional ByVal Header As Boolean = True)
        Try
            HSerialize.Deserialize(ParamExcel, Parameter.HExcel.XML_FILENAME)
            XlsFileName = FileName

            Dim constr As String
            If Header = True Then
                constr = "Provider=" & ParamExcel.Provider & ";Data Source=" & XlsFileName _
    & ";Extended Properties=" & ParamExcel.ExtendedProperties & ";"
            Else
                ' With Header False the extended properties are wrapped in double quotes with
                ' HDR=NO appended. For example, ExtendedProperties "X" gives Extended
                ' Properties="X;HDR=NO"; so the first row is read as data and not as column names.
                constr = "Provider=" & ParamExcel.Provider & ";Data Source=" & XlsFileName _
    & ";Extended Properties=""" & ParamExcel.ExtendedProperties & ";HDR=NO"";"
            End If
            cn.ConnectionString = constr
            cn.Open()
        Catch ex As Exception
            HDialog.MessageError(ex)
        End Try
    End Sub

    '全部　+　シート名
    Public Function ReadAll(ByRef TableName As DataTable, ByVal SheetName As String) As Integer
        ' The trailing $ makes the provider read the name as a worksheet. For example, SheetName
        ' "Data" builds SELECT * FROM [Data$]. Fill adds the rows to the DataTable passed in; that
        ' table is not replaced.
        Dim cmdSelect As New System.Data.OleDb.OleDbCommand("SELECT * FROM [" & SheetName & "$]", cn)
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        adapter.SelectCommand = cmdSelect
        adapter.Fill(TableName)
    End Function
    '全部　+　シート名 + 範囲
    Public Function ReadAll(ByRef TableName As DataTable, ByVal SheetName As String, ByVal CellFrom As String, ByVal CellTo As String) As Integer
        ' For example, SheetName "Data", CellFrom "A1" and CellTo "C10" build SELECT * FROM
        ' [Data$A1:C10], which limits the read to that block of cells.
        Dim cmdSelect As New System.Data.OleDb.OleDbCommand("SELECT * FROM [" & SheetName & "$" & CellFrom & ":" & CellTo & "]", cn)
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        adapter.SelectCommand = cmdSelect
        adapter.Fill(TableName)
    End Function
    '全部　+　範囲名
    Public Function ReadAllByRange(ByRef TableName As DataTable, ByVal RangeName As String) As Integer
        ' The name goes into the query as it stands, without brackets or $, so it must be a name
        ' defined in the workbook.
        Dim cmdSelect As New System.Data.OleDb.OleDbCommand("SELECT * FROM " & RangeName, cn)
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        adapter.SelectCommand = cmdSelect
        adapter.Fill(TableName)
    End Function

    Public Function Close()
        Try
            ' The connection is closed before the settings are written back; a failure in either
            ' step goes to HDialog.MessageError and is not raised.
            cn.Close()
            Call HSerialize.Serialize(ParamExcel, Parameter.HExcel.XML_FILENAME)
        Catch ex As Exception
            HDialog.MessageError(ex)
        End Try
    End Function

End Class

Public Class HSql
    ''' <summary>
    ''' The two constant pieces are joined into a template with empty data source and initial
    ''' catalog values; CreateConnectionString fills those in through the builder.
    ''' </summary>
    Private Const SQL_CONNECTIONSTRING1 As String = "integrated security=SSPI;data source="
    Private Const SQL_CONNECTIONSTRING2 As String = ";persist security info=False;Pooling=false;initial catalog="
    Private Const SQL_CONNECTIONSTRING1_SQL As String = "integrated security=false;data source="

    Public Shared Function CreateConnectionString(ByVal ServerName As String, _
    ByVal DatabaseName As String, Optional ByRef cn As SqlClient.SqlConnection = Nothing) As String
        ' Example: "SRV", "Sales" gives integrated security, data source SRV, persist security info
        ' False, Pooling false and initial catalog Sales: Windows login (LoginMode 1) through the
        ' overload below. Pooling=false makes every Open a new physical connection.
        CreateConnectionString = CreateConnectionString(New Parameter.HDatabase With {.InstanceName = ServerName, .DatabaseName = DatabaseName, .LoginMode = 1})

        ' The same string is also stored on a connection that is passed in. SqlConnection rejects
        ' a new ConnectionString while it is open, so the connection should be closed here.
        If Not IsNothing(cn) Then
            cn.ConnectionString = CreateConnectionString
        End If
    End Function

    Public Shared Function CreateConnectionString(ByVal param As Jaltazo.Parameter.HDatabase) As String
        ' LoginMode 1 uses Windows authentication. Any other value sends UserID and Password as a
        ' SQL Server login. The builder quotes each value, so a ";" in a value stays part of it.
        Dim builder As SqlClient.SqlConnectionStringBuilder
        If param.LoginMode = 1 Then
            builder = New SqlClient.SqlConnectionStringBuilder(SQL_CONNECTIONSTRING1 & SQL_CONNECTIONSTRING2)
        Else
            builder = New SqlClient.SqlConnectionStringBuilder(SQL_CONNECTIONSTRING1_SQL & SQL_CONNECTIONSTRING2)
            builder.Password = param.Password
            builder.UserID = param.UserID
        End If
        ' These are set after the template is parsed, so they replace its empty data source and
        ' initial catalog values.
        builder.DataSource = param.InstanceName
        builder.InitialCatalog = param.DatabaseName
        CreateConnectionString = builder.ConnectionString
    End Function

    ''' <summary>
    ''' cn must already be open for ExecuteNonQuery. The name is trimmed and bracketed by QuoteName.
    ''' Any error is reported through HDialog.MessageError and returned as False.
    ''' </summary>
    Public Shared Function CreateDatabase(ByVal cn As SqlClient.SqlConnection, ByVal databasename As String) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand()
            cmd.CommandText = "CREATE DATABASE " & QuoteName(databasename)
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function

    Public Shared Function DeleteDatabase(ByVal cn As SqlClient.SqlConnection, ByVal databasename As String) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand()
            cmd.CommandText = "DROP DATABASE " & QuoteName(databasename)
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An existing view is dropped first when overwrite is True; otherwise the call returns False.
    ''' The command text is appended after AS unquoted, so it must be the view's SELECT. ExistView
    ''' runs outside the Try, so a failure in that query goes to the caller.
    ''' </summary>
    Public Shared Function CreateView(ByVal cn As SqlClient.SqlConnection, ByVal viewname As String, _
            ByVal command As String, Optional ByVal overwrite As Boolean = True, _
            Optional ByVal errmsg As Boolean = False _
    ) As Boolean
        If ExistView(cn, viewname) Then
            If overwrite Then
                If Not DeleteView(cn, viewname) Then
                    If errmsg Then HDialog.MessageOK(viewname & "を作成できませんでした。")
                    Return False
                End If
            Else
                If errmsg Then
                    HDialog.MessageOK(viewname & "は既に存在します。")
                    Return False
                Else
                    Return False
                End If
            End If
        End If
        Try
            Dim sql As String = "CREATE VIEW " & QuoteName(viewname) & " AS " & command
            ' ExecuteCommand catches its own errors, reports them through HDialog.MessageError and
            ' returns False whatever errmsg is set to, so errmsg only governs messages raised in
            ' this function.
            Return ExecuteCommand(sql, cn)
        Catch ex As Exception
            If errmsg Then
                HDialog.MessageError(ex)
                Return False
            Else
                Return False
            End If
        End Try
    End Function

    Public Shared Function DeleteTable(ByVal cn As SqlClient.SqlConnection, ByVal tablename As String) As Boolean
        Try
            ' A table that is not there counts as success, so repeated calls return True. Because
            ' ExistTable runs inside the Try, its query failures are reported here and returned as
            ' False.
            If Not ExistTable(cn, tablename) Then Return True
            Dim cmd As New SqlClient.SqlCommand()
            cmd.CommandText = "DROP TABLE " & QuoteName(tablename)
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function

    Public Shared Function DeleteView(ByVal cn As SqlClient.SqlConnection, ByVal viewname As String) As Boolean
        Try
            ' As in DeleteTable, a missing view returns True, and an error in the existence check
            ' is caught by this Try.
            If Not ExistView(cn, viewname) Then Return True

            Dim cmd As New SqlClient.SqlCommand()
            cmd.CommandText = "DROP VIEW " & QuoteName(viewname)
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function

    Private Shared Function QuoteName(ByVal name As String) As String
        ' Trims the name, doubles any closing bracket, then wraps it in brackets, so that it stays
        ' a single identifier. For example, " My]View " becomes [My]]View].
        Return "[" & Trim(name).Replace("]", "]]") & "]"
    End Function

    Public Shared Function ExistDatabase(ByVal cn As SqlClient.SqlConnection, ByVal dbname As String) As Boolean
        Dim flag As Boolean = False
        Dim ds As New DataSet

        ' The trimmed name is passed as a parameter and matched by the server against every
        ' database. A query failure goes to the caller.
        Dim adapter As New SqlClient.SqlDataAdapter("SELECT name FROM sysdatabases WHERE name = @dbname", cn)
        adapter.SelectCommand.Parameters.AddWithValue("@dbname", Trim(dbname))
        adapter.Fill(ds, "sysdatabases")
        If ds.Tables("sysdatabases").Rows.Count > 0 Then
            flag = True
        End If
        Return flag
    End Function

    Public Shared Function ExistTable(ByVal cn As SqlClient.SqlConnection, ByVal tablename As String) As Boolean
        Dim flag As Boolean = False
        Dim ds As New DataSet

        ' Every user table name is fetched and compared in code after trimming both sides, with
        ' case ignored as the server does, so a table of that name in any schema matches. A query
        ' failure goes to the caller.
        Dim adapter As New SqlClient.SqlDataAdapter("SELECT * FROM sysobjects WHERE type = 'U'", cn)
        adapter.Fill(ds, "sysobjects")
        If ds.Tables("sysobjects").Rows.Count > 0 Then
            For i As Integer = 0 To ds.Tables("sysobjects").Rows.Count - 1
                ' For example, a stored name "Orders" matches a tablename of " orders ", because
                ' both sides are trimmed and compared with case ignored.
                If String.Equals(Trim(ds.Tables("sysobjects").Rows(i).Item("name")), Trim(tablename), StringComparison.OrdinalIgnoreCase) Then
                    flag = True
                    Exit For
                End If
            Next
        End If
        Return flag
    End Function

    Public Shared Function ExistView(ByVal cn As SqlClient.SqlConnection, ByVal viewname As String) As Boolean
        Dim flag As Boolean = False
        Dim ds As New DataSet

        ' Works as ExistTable does, but fetches objects of type V (views), so a table with the
        ' same name is not a match.
        Dim adapter As New SqlClient.SqlDataAdapter("SELECT * FROM sysobjects WHERE type = 'V'", cn)
        adapter.Fill(ds, "sysobjects")
        If ds.Tables("sysobjects").Rows.Count > 0 Then
            For i As Integer = 0 To ds.Tables("sysobjects").Rows.Count - 1
                If String.Equals(Trim(ds.Tables("sysobjects").Rows(i).Item("name")), Trim(viewname), StringComparison.OrdinalIgnoreCase) Then
                    flag = True
                    Exit For
                End If
            Next
        End If
        Return flag
    End Function

    Public Shared Function ReadTable(ByVal cn As SqlClient.SqlConnection, ByVal tablename As String, ByRef ds As DataSet) As Boolean
        Try
            ' tablename is used both in the FROM text and as the name of the DataSet table.
            ' Calling this again with the same DataSet adds rows to that same table. Errors are
            ' reported and returned as False.
            Dim adapter As New SqlClient.SqlDataAdapter("SELECT * FROM " & tablename, cn)
            adapter.Fill(ds, tablename)
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function

    '********************************************************
    '機能        : Update,Create,Delete,Alter ステートメントを送る
    '引数        : cmd = コマンド
    '              cn = コネクション
    '戻り値      : 成否
    '********************************************************
    Public Shared Function ExecuteCommand(ByVal cmd As String, ByVal cn As SqlClient.SqlConnection) As Boolean
        Try
            ' Any exception, including one from an unopened connection, is reported through
            ' HDialog.MessageError, so callers see only the Boolean result.
            Dim sqlCommand As New SqlClient.SqlCommand(cmd, cn)
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            HDialog.MessageError(ex)
            Return False
        End Try
    End Function


End Class

Public Class HDb
    Public Shared Function dbStr(ByVal obj As Object, Optional ByVal defvalue As String = "") As String
        If Not IsDBNull(obj) Then
            ' Only trailing spaces are removed. For example, a fixed-width value "ab   " becomes
            ' "ab".
            Return RTrim(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbInt(ByVal obj As Object, Optional ByVal defvalue As Integer = 0) As Integer
        If Not IsDBNull(obj) Then
            ' CInt rounds to the nearest even number, so 2.5 gives 2 and 3.5 gives 4. Values
            ' outside the Integer range throw OverflowException.
            Return CInt(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbLng(ByVal obj As Object, Optional ByVal defvalue As Long = 0) As Long
        If Not IsDBNull(obj) Then
            Return CLng(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function strLng(ByVal obj As String, Optional ByVal defvalue As Long = 0) As Long
        ' An empty or blank string, including Nothing, returns defvalue. Other text goes to CLng,
        ' so " 42 " gives 42 and non-numeric text throws.
        If Trim(obj) <> "" Then
            Return CLng(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbDbl(ByVal obj As Object, Optional ByVal defvalue As Double = 0) As Double
        If Not IsDBNull(obj) Then
            Return CDbl(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbDec(ByVal obj As Object, Optional ByVal defvalue As Decimal = 0) As Decimal
        If Not IsDBNull(obj) Then
            Return CDec(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbBool(ByVal obj As Object, Optional ByVal defvalue As Boolean = False) As Boolean
        If Not IsDBNull(obj) Then
            Return CBool(obj)
        Else
            Return defvalue
        End If
    End Function
    Public Shared Function dbDate(ByVal obj As Object) As Date
        If Not IsDBNull(obj) Then
            Return CDate(obj)
        Else
            ' DBNull gives the current date and time, and no default can be passed, so callers
            ' cannot tell a null from a value written at that moment.
            Return Now
        End If
    End Function
    ''' <summary>
    ''' Maps a truthy value to 1 and a false one to 0. For example, True or 5 give 1 and 0 gives 0;
    ''' DBNull gives defvalue.
    ''' </summary>
    Public Shared Function dbBoolValue(ByVal obj As Object, Optional ByVal defvalue As Integer = 0) As Integer
        If Not IsDBNull(obj) Then
            If CBool(obj) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return defvalue
        End If
    End Function
End Class
End Namespace
