''' <summary>
''' Collects a backup folder and a backup file name in an option dialog. Load fills the folder from
''' the environment's backup folder and the name from BackupFile, browsing can replace the folder,
''' and SaveSetting copies both boxes into BackupPath and BackupFile.
''' </summary>
Public Class SBackupFolderForm
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    Public BackupPath As String = ""
    Public BackupFile As String = ""

    Private Sub SBackupFolderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any BackupPath value the caller set is never read, so the folder box always starts from
        ' the environment folder.
        txtBackupPath.Text = Jaltazo.HEnvironment.GetEnvironmentFolder( _
                                Jaltazo.HEnvironment.FolderTypes.Backup, True)
        txtBackupFile.Text = BackupFile
    End Sub

    Private Sub btnBackupPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupPath.Click

        Dim path As String
        Try
            path = Jaltazo.Forms.Dialog.HDialog.FolderBrowserDialog(txtBackupPath.Text, "バックアップ先のフォルダ指定")
            If path <> "" Then
                txtBackupPath.Text = path
            End If
        Catch ex As Exception
            ' An error from the folder picker is dropped without a message, and the folder text
            ' stays as it was.
            Exit Sub
        End Try
    End Sub

    Private Sub SBackupFolderForm_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SaveSetting
        BackupPath = txtBackupPath.Text()
        BackupFile = txtBackupFile.Text()
    End Sub
End Class
