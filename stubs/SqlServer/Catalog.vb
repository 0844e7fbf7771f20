' SQL Server stand-in: the master catalogue (databases with their data files, and SQL logins),
' kept in the SQLite file master.mdf of the data folder. Each database is one SQLite file; file
' names are reported with backslashes, as a Windows server would, and mapped back here.
Imports Mono.Data.Sqlite

Public Class Catalog
    Public ReadOnly Folder As String

    Public Sub New(ByVal folder As String, ByVal saPassword As String)
        Me.Folder = folder
        Directory.CreateDirectory(folder)
        Using cn As SqliteConnection = Open(Path.Combine(folder, "master.mdf"))
            ' COLLATE NOCASE folds only ASCII letters, so names that differ only in the case of
            ' other letters count as different here, unlike SQL Server's usual case-insensitive
            ' collation.
            Exec(cn, "CREATE TABLE IF NOT EXISTS __databases(name TEXT PRIMARY KEY COLLATE NOCASE, filename TEXT)")
            Exec(cn, "CREATE TABLE IF NOT EXISTS __logins(name TEXT PRIMARY KEY COLLATE NOCASE, password TEXT)")
            Exec(cn, "INSERT OR IGNORE INTO __databases VALUES ('master', @f)", "@f", ToServerPath(Path.Combine(folder, "master.mdf")))
            Exec(cn, "INSERT OR IGNORE INTO __logins VALUES ('sa', @p)", "@p", saPassword)
        End Using
    End Sub

    Public ReadOnly Property MasterFile() As String
        Get
            Return Path.Combine(Folder, "master.mdf")
        End Get
    End Property

    Public Shared Function ToServerPath(ByVal localPath As String) As String
        Return localPath.Replace("/", "\")
    End Function

    Public Shared Function ToLocalPath(ByVal serverPath As String) As String
        Return serverPath.Replace("\", "/")
    End Function

    Public Shared Function Open(ByVal file As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & file)
        cn.Open()
        Return cn
    End Function

    Public Shared Function Exec(ByVal cn As SqliteConnection, ByVal sql As String, ParamArray ByVal nameValues() As Object) As Object
        Using cmd As New SqliteCommand(sql, cn)
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(nameValues(i)), nameValues(i + 1))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function CheckLogin(ByVal user As String, ByVal password As String) As Boolean
        Using cn As SqliteConnection = Open(MasterFile)
            Return Exec(cn, "SELECT 1 FROM __logins WHERE name = @n AND password = @p", "@n", user, "@p", password) IsNot Nothing
        End Using
    End Function

    ''' <summary>The local path of a database's data file; Nothing when there is no such database.</summary>
    Public Function DataFile(ByVal name As String) As String
        Using cn As SqliteConnection = Open(MasterFile)
            Dim f As Object = Exec(cn, "SELECT filename FROM __databases WHERE name = @n", "@n", name)
            If f Is Nothing Then Return Nothing
            Return ToLocalPath(CStr(f))
        End Using
    End Function

    Public Function Exists(ByVal name As String) As Boolean
        Return DataFile(name) IsNot Nothing
    End Function

    Public Sub Register(ByVal name As String, ByVal localFile As String)
        Using cn As SqliteConnection = Open(MasterFile)
            Exec(cn, "INSERT OR REPLACE INTO __databases VALUES (@n, @f)", "@n", name, "@f", ToServerPath(localFile))
        End Using
    End Sub

    Public Sub Unregister(ByVal name As String)
        Using cn As SqliteConnection = Open(MasterFile)
            Exec(cn, "DELETE FROM __databases WHERE name = @n", "@n", name)
        End Using
    End Sub

    Public Shared Function LogFileOf(ByVal dataFile As String) As String
        Return Path.Combine(Path.GetDirectoryName(dataFile), Path.GetFileNameWithoutExtension(dataFile) & "_log.ldf")
    End Function
End Class
