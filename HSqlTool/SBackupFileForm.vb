''' <summary>
''' Lets the user pick the path of one backup file in an option dialog. The caller sets BackupFile
''' before showing the form, Load copies it into the text box, the browse button can replace it
''' through a save-file dialog with LZH as its extension, and SaveSetting writes the text back.
''' </summary>
Public Class SBackupFileForm
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    Public BackupFile As String = ""

    Private Sub SBackupFileForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtBackupPath.Text = BackupFile
    End Sub

    Private Sub btnBackupPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupPath.Click

        Dim path As String
        Try
            ' An empty path starts the dialog with no folder; a malformed one makes
            ' GetDirectoryName throw, and the error is shown.
            path = Jaltazo.Forms.Dialog.HDialog.SaveFile(txtBackupPath.Text, _
                                    If(txtBackupPath.Text = "", "", System.IO.Path.GetDirectoryName(txtBackupPath.Text)), "LZH", "LZH", "")
            ' An empty result leaves the typed path as it was, so browsing never clears the box.
            If path <> "" Then
                txtBackupPath.Text = path
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    Private Sub SBackupFileForm_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SaveSetting
        ' Only this handler writes the edited path back, so BackupFile keeps the caller's value
        ' until SaveSetting is raised.
        BackupFile = txtBackupPath.Text()

    End Sub
End Class
