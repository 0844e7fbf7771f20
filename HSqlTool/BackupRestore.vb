' Backs up and restores SQL Server databases through the given connection, wrapping each backup in
' an LZH archive. DoBackup asks for a target folder and refuses to run if sp_who shows a session
' on the database. It then writes a BACKUP DATABASE file into a temporary folder named after the
' backup, packs that folder's files with CLha and deletes the folder. DoRestore picks an archive
' or a raw backup file and unpacks it beside the archive. It reads the backup's file list with
' CheckRestore, then runs either a plain restore or one that moves the data and log files to paths
' chosen in SetDbNameForm.
Imports Jaltazo.Forms.Dialog
Imports System.Data.SqlClient
Imports System.IO

Public Class BackupRestore
  ''' <summary>
  ''' These fields are shared across calls, so each DoBackup or DoRestore overwrites what the
  ''' previous run left in them.
  ''' </summary>
  Public Shared BackupPath As String = ""       'バックアップ先のフォルダ
  Public Shared BackupFile As String = ""       '作成されたバックアップファイル
  Public Shared BackupTempFolder As String = ""   'このフォルダにBackupが作成される
  Public Shared DbFileName As String = ""       'バックアップに使うDBファイル名
  Public Shared CreatedFile As String = ""      '作成されたBackupファイル

  Public Shared Sub DoBackup(ByVal cn As SqlConnection, ByVal InstanceName As String, ByVal DataBaseName As String)
    Try
      ' The name is the database name, "#", then a timestamp in "yyyyMMdd HHmmss" form, so
      ' GetDbFilenameFromBackupfile can later recover the database name from the part before "#".
      BackupFile = CreateBackupFilename(DataBaseName) & ".LZH"
      Dim frm As New SBackupFolderForm
      frm.Text = "[" & InstanceName & "]-[" & DataBaseName & "]のバックアップ"
      frm.BackupFile = BackupFile
      If frm.ShowDialog = DialogResult.Cancel Then Exit Sub
      BackupPath = frm.BackupPath
      ' The extension is stripped because the bare name is reused both as the temporary folder
      ' name and, with ".lzh" appended, as the archive name.
      BackupFile = IO.Path.GetFileNameWithoutExtension(frm.BackupFile)

      Application.DoEvents()
      Cursor.Current = Cursors.WaitCursor
      If CheckDbUsing(cn, DataBaseName) Then
        Cursor.Current = Cursors.Default
        Exit Sub
      End If
      ' BackupPath is joined by plain concatenation, so a trailing backslash on it decides whether
      ' the temporary folder lands inside it.
      BackupTempFolder = BackupPath & BackupFile & "\"
      IO.Directory.CreateDirectory(BackupTempFolder)
      ' BACKUP DATABASE resolves this path on the server, so the file lands in the folder just
      ' created only when the server sees the same path.
      DbFileName = BackupTempFolder & DataBaseName & ".dat"


      ' A failed backup has shown its error; no archive is made and no completion is reported.
      If BackupDb(cn, DataBaseName, DbFileName) = False Then
        IO.Directory.Delete(BackupTempFolder, True)
        Cursor.Current = Cursors.Default
        Exit Sub
      End If

      Dim Files() As String = IO.Directory.GetFiles(BackupTempFolder)
      CreatedFile = BackupPath & BackupFile & ".lzh"
      Dim aMode As Integer
      ' Every file found in the temporary folder is packed into the single archive at CreatedFile,
      ' one Pack call per file.
      For i As Integer = 0 To Files.GetUpperBound(0)
        aMode = 0
        CLha.Pack(aMode, CreatedFile, BackupPath & BackupFile, Files(i))
      Next

      ' Removing the temporary folder leaves only the .lzh archive in BackupPath.
      IO.Directory.Delete(BackupTempFolder, True)
      cn.Close()
      Cursor.Current = Cursors.Default
      HDialog.MessageOK("バックアップが完了しました。" & vbCrLf & CreatedFile, "")
    Catch ex As Exception
      ' Any exception resets the cursor and shows the error, and no completion message follows.
      Cursor.Current = Cursors.Default
      ErrorDialog.MessageError(ex)
    End Try
  End Sub
  ''' <summary>
  ''' When ExMode is True, the restore settings form is shown even when the backup's original file
  ''' folders exist.
  ''' </summary>
  Public Shared Sub DoRestore(ByVal cn As SqlConnection, ByVal InstanceName As String, ByVal ExMode As Boolean)
    Try
      Dim s As String

      s = ""
      s = s & "リストアを実行すると既存のデータはすべて置き換えられます。" & vbCrLf
      s = s & "この操作は元に戻せません。" & vbCrLf
      s = s & "実行してもよろしいですか？" & vbCrLf
      If HDialog.MessageOKCancel(s, MessageBoxIcon.Warning, "確認") = DialogResult.Cancel Then
        Exit Sub
      End If


      Dim BackupFile As String = ""         'リストア元ファイル
      Dim BackupExtractFolder As String     '解凍したファイルを格納するフォルダ
      ' This folder is only the starting folder for the file dialog; when it is missing, the
      ' application folder is used instead.
      BackupExtractFolder = Jaltazo.HEnvironment.GetEnvironmentFolder(Jaltazo.HEnvironment.FolderTypes.Backup, False)
      If Directory.Exists(BackupExtractFolder) = False Then
        BackupExtractFolder = Application.StartupPath
      End If
      Application.DoEvents()
      BackupFile = HDialog.OpenFile("*.lzh", BackupExtractFolder, "lzh", "バックアップ", "")
      ' An empty result means the file dialog was cancelled.
      If BackupFile = "" Then Exit Sub
      Application.DoEvents()

      Dim ExtractFolder As String = ""
      ' An archive is extracted into a folder named after it beside it, and the first .dat found
      ' there becomes the restore source. A file with no .dat makes files(0) throw, which ends in
      ' the catch. Any other extension is restored directly as a backup file.
      If Path.GetExtension(BackupFile).ToUpper = ".LZH" Then
        ExtractFolder = Path.GetDirectoryName(BackupFile) & "\" & Path.GetFileNameWithoutExtension(BackupFile)
        CLha.UnPack(0, BackupFile, ExtractFolder, "*.*")
        Dim files() As String
        files = Directory.GetFiles(ExtractFolder, "*.dat")
        DbFileName = files(0)
      Else
        DbFileName = BackupFile
      End If

      Dim dbnm As String
      dbnm = ""
      ' The database name is the text before the first "#" of the file name, so "Sales#20240101
      ' 093000.lzh" gives "Sales". A name without "#" yields the whole file name, extension
      ' included, and the Boolean result is not checked.
      GetDbFilenameFromBackupfile(BackupFile, dbnm)

      Application.DoEvents()


      '----------------------
      'データベースの存在チェック
      '----------------------

      Dim ret As Boolean
      Dim DbName As String
      Dim LogName As String
      Dim DbPath As String
      Dim LogPath As String
      ' CheckRestore fills the logical names and physical paths from the backup's file list. It
      ' returns False when either recorded folder is missing on this machine or when the read
      ' fails.
      ret = CheckRestore(cn, DbFileName, DbName, LogName, DbPath, LogPath)
      If ret = False Then
        HDialog.MessageError("バックアップファイルの復元先が見つかりません。" & vbCrLf & _
          "この現象はバックアップと復元を異なるパソコンで実行した場合などに発生します。" & vbCrLf & _
          "復元先のパスを指定してください。")
      End If

      '----------------------
      '復元設定画面へ
      '----------------------
      If ret = False Or ExMode = True Then
        Dim frm As New SetDbNameForm
        frm.cn = cn
        frm.ExMode = ExMode
        frm.DatabaseName = dbnm
        frm.DbName = DbName
        frm.LogName = LogName
        frm.DbPath = DbPath
        frm.LogPath = LogPath
        frm.InstanceName = InstanceName
        If frm.ShowDialog = DialogResult.Cancel Then
          ' On cancel, the extracted copy is removed so no unpacked backup stays behind.
          If ExtractFolder <> "" Then IO.Directory.Delete(ExtractFolder, True)
          Exit Sub
        End If
        dbnm = frm.DatabaseName
        DbName = frm.DbName
        LogName = frm.LogName
        DbPath = frm.DbPath
        LogPath = frm.LogPath

        Application.DoEvents()
        If RestoreDbEx(cn, dbnm, DbFileName, DbName, LogName, DbPath, LogPath) = True Then
          HDialog.MessageOK("リストアが完了しました。" & vbCrLf & dbnm, "")
        End If
      Else
        ' The plain restore reuses the physical paths recorded in the backup, which CheckRestore
        ' has just found to exist.
        If RestoreDb(cn, dbnm, DbFileName) = True Then
          HDialog.MessageOK("リストアが完了しました。" & vbCrLf & dbnm, "")
        End If
      End If


      '----------------------
      '後処理
      '----------------------
      If ExtractFolder <> "" Then IO.Directory.Delete(ExtractFolder, True)

    Catch ex As Exception
      ErrorDialog.MessageError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns True if any sp_who session is on dbname, or if the query fails (its error is shown).
  ''' </summary>
  Public Shared Function CheckDbUsing(ByVal cn As SqlConnection, ByVal dbname As String) As Boolean
    Dim dr As SqlDataReader = Nothing
    Try
      Dim sql As String
      sql = "EXEC sp_who"
      Dim Com As New SqlCommand(sql, cn)
      dr = Com.ExecuteReader()
      '一覧を表示
      Dim Flag As Boolean = False
      Dim s As String = ""
      If dr.HasRows Then
        Do While dr.Read
          ' Only the first matching session is listed, because the loop exits at its first hit.
          If IsDBNull(dr("dbname")) = False AndAlso _
            Trim(dr("dbname")) = dbname Then
            Flag = True
            s = s & "コンピュータ名:" & Trim(dr("hostname"))
            s = s & "  ログイン名:" & Trim(dr("loginame"))
            s = s & vbCrLf
            Exit Do
          End If
        Loop
      End If
      dr.Close()
      If Flag = True Then
        'データベースが使用中です。
        HDialog.MessageError("データベースが使用中です。" & vbCrLf & vbCrLf & s)
        Return True
      End If
    Catch ex As Exception
      If dr IsNot Nothing Then dr.Close()
      ErrorDialog.MessageError(ex)
      Return True
    End Try
    Return False
  End Function
  Public Shared Function CreateBackupFilename(ByVal dbname As String) As String
    Dim s As String
    ' The timestamp has one-second resolution, so two backups of the same database within one
    ' second get the same name.
    s = dbname & "#" & Now.ToString("yyyyMMdd HHmmss")
    Return s
  End Function
  Public Shared Function GetDbFilenameFromBackupfile(ByVal bkname As String, ByRef dbname As String) As Boolean
    Dim s As String
    Dim ss() As String
    Try
      s = IO.Path.GetFileName(bkname)
      ' Everything after the first "#" is dropped, so a database name that itself contains "#"
      ' comes back truncated.
      ss = s.Split("#")
      dbname = ss(0)
    Catch ex As Exception
      Return False
    End Try
    Return True
  End Function
  ''' <summary>
  ''' The function takes the physical path of master's first file and cuts it at the last backslash.
  ''' For example, "C:\Data\master.mdf" gives "C:\Data", with no trailing backslash. It returns ""
  ''' when there are no rows or when the query fails.
  ''' </summary>
  Public Shared Function GetDefaultSqlDataPath(ByVal cn As SqlConnection) As String
    Dim sql As String
    Dim DefaultPath As String = ""
    Try
      sql = "SELECT name, filename FROM sysdatabases WHERE name = 'master'"
      Dim Com As New SqlCommand(sql, cn)
      Dim dr As SqlDataReader
      dr = Com.ExecuteReader()
      If dr.HasRows Then
        dr.Read()
        DefaultPath = dr.GetString(1)
        Dim pos As Integer
        pos = DefaultPath.LastIndexOf("\"c)
        DefaultPath = DefaultPath.Substring(0, pos)
      Else
        dr.Close()
        Return ""
      End If
      dr.Close()
    Catch ex As Exception
      ErrorDialog.MessageError(ex)
      Return ""
    End Try
    Return DefaultPath
  End Function

  Public Shared Function BackupDb(ByVal cn As SqlConnection, ByVal DbName As String, ByVal DbFileName As String) As Boolean
    Dim sql As String
    Dim Com As SqlCommand
    Try
      ' Both the database name and the disk path are passed as parameters, which BACKUP DATABASE
      ' accepts in place of literals.
      sql = "BACKUP DATABASE @DbName TO DISK=@DbFileName"
      Com = New SqlCommand(sql, cn)
      Com.Parameters.AddWithValue("@DbName", DbName)
      Com.Parameters.AddWithValue("@DbFileName", DbFileName)
      Com.ExecuteNonQuery()

    Catch ex As Exception
      ErrorDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function
  Public Shared Function CheckRestore(ByVal cn As SqlConnection, ByVal DbFileName As String, Optional ByRef DbName As String = "", _
    Optional ByRef LogName As String = "", Optional ByRef DbPath As String = "", Optional ByRef LogPath As String = "") As Boolean

    Dim dr As SqlDataReader = Nothing
    Try
      Dim sql As String
      ' FILE=1 reads the first backup set in the file. Each row describes one database file, and
      ' the code takes the first row as the data file and the second as the log file.
      sql = "RESTORE FILELISTONLY FROM DISK=@DbFileName WITH FILE=1"
      Dim Com As New SqlCommand(sql, cn)
      Com.Parameters.AddWithValue("@DbFileName", DbFileName)
      dr = Com.ExecuteReader()
      If dr.HasRows Then
        dr.Read()
        DbName = Trim(dr("LogicalName"))
        DbPath = Trim(dr("PhysicalName"))
        ' A backup with only one file row throws here and ends in the catch, which closes the
        ' reader so the restore can still use the connection, and returns False.
        dr.Read()
        LogName = Trim(dr("LogicalName"))
        LogPath = Trim(dr("PhysicalName"))
      End If
      dr.Close()

      ' Directory.Exists checks the folders as seen from this machine, not from the SQL Server
      ' host.
      If Directory.Exists(IO.Path.GetDirectoryName(DbPath)) = False Then
        Return False
      End If
      If Directory.Exists(IO.Path.GetDirectoryName(LogPath)) = False Then
        Return False
      End If
    Catch ex As Exception
      If dr IsNot Nothing Then dr.Close()
      ErrorDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function
  Public Shared Function RestoreDb(ByVal cn As SqlConnection, ByVal DbName As String, ByVal DbFileName As String) As Boolean
    ' The status form is modeless, and DoEvents lets it paint before ExecuteNonQuery blocks the UI
    ' thread.
    Dim hbar As New Jaltazo.Forms.Dialog.HStatusBarForm
    hbar.Message = "復元中..."
    hbar.Show()
    Application.DoEvents()

    Try
      Dim Com As SqlCommand
      Dim sql As String
      sql = "RESTORE DATABASE @DbName FROM DISK=@DbFileName"
      Com = New SqlCommand(sql, cn)
      Com.Parameters.AddWithValue("@DbName", DbName)
      Com.Parameters.AddWithValue("@DbFileName", DbFileName)
      Com.ExecuteNonQuery()
      hbar.Close()
    Catch ex As Exception
      hbar.Close()
      ErrorDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function
  Public Shared Function RestoreDbEx(ByVal cn As SqlConnection, ByVal DatabaseName As String, ByVal DbFileName As String, _
    ByVal DbName As String, ByVal LogName As String, ByVal DbPath As String, ByVal LogPath As String) As Boolean
    Dim hbar As New Jaltazo.Forms.Dialog.HStatusBarForm
    hbar.Message = "復元中..."
    hbar.Show()
    Application.DoEvents()

    Try
      Dim Com As SqlCommand
      Dim sql As String
      sql = ""
      sql = sql & "RESTORE DATABASE @DatabaseName FROM DISK=@DbFileName "
      ' Each MOVE relocates one logical file to a new physical path, so DbName and LogName must
      ' match the logical names that RESTORE FILELISTONLY reported.
      sql = sql & " WITH MOVE @DbName TO @DbPath, "
      sql = sql & " MOVE @LogName TO @LogPath "
      Com = New SqlCommand(sql, cn)
      Com.Parameters.AddWithValue("@DatabaseName", DatabaseName)
      Com.Parameters.AddWithValue("@DbFileName", DbFileName)
      Com.Parameters.AddWithValue("@DbName", DbName)
      Com.Parameters.AddWithValue("@DbPath", DbPath)
      Com.Parameters.AddWithValue("@LogName", LogName)
      Com.Parameters.AddWithValue("@LogPath", LogPath)
      Com.ExecuteNonQuery()
      hbar.Close()
    Catch ex As Exception
      hbar.Close()
      ErrorDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function

End Class
