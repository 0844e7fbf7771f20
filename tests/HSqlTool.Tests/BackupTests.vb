Imports Xunit

''' <summary>T13 and T14: back up a database into an LZH archive and restore it under another name.</summary>
Public Class BackupTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every test gets its own server,
    ''' set up by the constructor and disposed with the test.
    ''' </summary>
    Private ReadOnly Server As New SqlServerStandIn
    ''' <summary>
    ''' The backup folder persists between tests. The constructor empties it so that the Single
    ''' calls below find only the archive made by the current test.
    ''' </summary>
    Private ReadOnly BackupFolder As String = Jaltazo.HEnvironment.GetEnvironmentFolder(Jaltazo.HEnvironment.FolderTypes.Backup, True)

    Public Sub New()
        Server.CreateSales()
        ' Only files are deleted here, not subfolders. The checks that no folders remain therefore
        ' assume earlier runs left none.
        For Each f As String In IO.Directory.GetFiles(BackupFolder)
            IO.File.Delete(f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        Server.Dispose()
    End Sub

    ''' <summary>Backs up Sales through the context menu, taking the backup window's defaults; returns the dialogs' texts.</summary>
    Private Function BackUpSales(ByVal frm As HSqlTool.frmMain) As List(Of String)
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        ' Every dialog is answered OK. For the backup-folder window, the callback also clicks OK,
        ' so the default folder is accepted without change.
        Using answerer As New DialogAnswerer(DialogResult.OK, Sub(f)
                                                                  If TypeOf f Is HSqlTool.SBackupFolderForm Then CType(f, HSqlTool.SBackupFolderForm).btnOk.PerformClick()
                                                              End Sub)
            Choose(frm, db, frm.mnuDbBackup)
            ' Seen is returned inside the Using block, so the texts are read before the answerer
            ' is disposed.
            Return answerer.Seen
        End Using
    End Function

    <Fact>
    Public Sub Backup_WritesArchiveHoldingTheBackup()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim seen As List(Of String) = BackUpSales(frm)
        ' Single fails unless exactly one archive matches, which is why the constructor cleared
        ' the folder.
        Dim archive As String = IO.Directory.GetFiles(BackupFolder, "Sales#*.lzh").Single()
        ' The file name must be the database name, "#", eight digits, a space, six digits and
        ' ".lzh".
        Assert.Matches("^Sales#\d{8} \d{6}\.lzh$", IO.Path.GetFileName(archive))
        Assert.Contains("バックアップが完了しました。", seen.Last())
        ' After a backup, only the archive may remain in the backup folder, with no subfolder left
        ' behind.
        Assert.Empty(IO.Directory.GetDirectories(BackupFolder))
        Dim extracted As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The archive is extracted into a new uniquely named temp folder, so the check cannot pick
        ' up files from another run.
        Assert.True(HSqlTool.CLha.UnPack(0, archive, extracted, "*.*"))
        Dim dat As String = IO.Path.Combine(extracted, "Sales.dat")
        ' The extracted Sales.dat must be a backup the server can read, and the first value of its
        ' file list must be Sales.
        Assert.Equal("Sales", Server.Scalar("master", "RESTORE FILELISTONLY FROM DISK='" & dat & "' WITH FILE=1"))
        IO.Directory.Delete(extracted, True)
    End Sub

    <Fact>
    Public Sub Backup_RefusedWhileAnotherSessionUsesTheDatabase()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        ' While this second connection stays open, Sales remains in use for the whole backup
        ' attempt.
        Using other As SqlClient.SqlConnection = Server.Connect("Sales")
            Dim seen As List(Of String) = BackUpSales(frm)
            Assert.Contains("データベースが使用中です。", seen.Last())
            Assert.Contains("ログイン名:sa", seen.Last())
        End Using
        ' A refused backup must leave no archive.
        Assert.Empty(IO.Directory.GetFiles(BackupFolder, "*.lzh"))
        ' A backup the server refuses (the database is gone) reports no completion.
        Dim db As TreeNode = Child(frm.tv.Nodes(0).Nodes(0), "Sales")
        Server.Execute("master", "DROP DATABASE [Sales]")
        Using answerer As New DialogAnswerer(DialogResult.OK, Sub(f)
                                                                  If TypeOf f Is HSqlTool.SBackupFolderForm Then CType(f, HSqlTool.SBackupFolderForm).btnOk.PerformClick()
                                                              End Sub)
            Choose(frm, db, frm.mnuDbBackup)
            Assert.Contains("does not exist", answerer.Seen.Last())
        End Using
        ' Files and folders are checked together, because a backup that fails on the server must
        ' leave nothing at all.
        Assert.Empty(IO.Directory.GetFileSystemEntries(BackupFolder))
    End Sub

    <Fact>
    Public Sub Restore_UnderNewNameGivesTheBackedUpRows()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        BackUpSales(frm)
        Dim archive As String = IO.Directory.GetFiles(BackupFolder, "Sales#*.lzh").Single()
        ' One row is deleted after the backup, so the counts below can tell the restored copy (2
        ' rows) from the live database (1 row).
        Server.Execute("Sales", "DELETE FROM Customer WHERE id = 2")
        Dim db As TreeNode = Child(frm.tv.Nodes(0).Nodes(0), "Sales")
        Dim offeredName As String = Nothing
        ' The callback reads target each time it runs. Changing target between the two restores
        ' therefore changes the name typed into the dialog.
        Dim target As String = ""
        Using answerer As New DialogAnswerer(DialogResult.OK, Sub(f)
                                                                  ' The file dialog is answered with the archive just
                                                                  ' made.
                                                                  If IsFileDialog(f) Then AnswerFileDialog(f, archive)
                                                                  If TypeOf f Is HSqlTool.SetDbNameForm Then
                                                                      Dim setName As HSqlTool.SetDbNameForm = CType(f, HSqlTool.SetDbNameForm)
                                                                      offeredName = setName.txtDatabaseName.Text
                                                                      setName.txtDatabaseName.Text = target
                                                                      setName.btnOk.PerformClick()
                                                                  End If
                                                              End Sub)
            ' An empty name is refused by the server, whose message the program shows.
            Choose(frm, db, frm.mnuDbRestore)
            Assert.Contains("An object or column name is missing or empty.", answerer.Seen.Last())
            ' The refused restore must not have created a database with an empty name.
            Assert.Equal(0L, Server.Scalar("master", "SELECT count(*) FROM sysdatabases WHERE name = ''"))
            target = "Sales2"
            Choose(frm, db, frm.mnuDbRestore)
            Assert.Contains("リストアが完了しました。", answerer.Seen.Last())
        End Using
        ' Before the test overwrote it, the name dialog first offered the source database's name.
        Assert.Equal("Sales", offeredName)
        Assert.Equal(2L, Server.Scalar("Sales2", "SELECT count(*) FROM Customer"))
        Assert.Equal(1L, Server.Scalar("Sales", "SELECT count(*) FROM Customer"))
        ' The restored data file must take the new database's name rather than keeping Sales's.
        Assert.EndsWith("Sales2.mdf", CStr(Server.Scalar("master", "SELECT filename FROM sysdatabases WHERE name = 'Sales2'")))
        ' As with backup, a restore must leave no subfolder in the backup folder.
        Assert.Empty(IO.Directory.GetDirectories(BackupFolder))
    End Sub
End Class
