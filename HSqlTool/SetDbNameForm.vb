' Lets the user edit a database's name, its logical data and log names, and the folder and file
' name of each file. On LoadSetting the public fields fill the text boxes, with each full path
' split into folder and file name. On SaveSetting the boxes are joined back into those fields.
' ExMode or a double-click makes a name box editable.
Imports Jaltazo.Forms.Dialog
Imports System.Data.SqlClient
Imports System.IO

Public Class SetDbNameForm
    Inherits HOptionDialog
    Public ExMode As Boolean = False
    Public DbName As String = ""
    Public LogName As String = ""
    Public DbPath As String = ""
    Public LogPath As String = ""
    Public InstanceName As String = ""
    Public DatabaseName As String = ""

    Public cn As SqlConnection
    ''' <summary>
    ''' Stays False until the boxes are filled, so setting txtDatabaseName during load keeps the
    ''' loaded file names.
    ''' </summary>
    Private LoadFlag As Boolean = False
    Private Sub SetDbNameForm_LoadSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadSetting
        If ExMode Then
            txtDatabaseName.ReadOnly = False
        End If
        txtDatabaseName.Text = DatabaseName
        txtDbName.Text = DbName
        txtLogName.Text = LogName

        txtDbPath.Text = Path.GetDirectoryName(DbPath)
        txtLogPath.Text = Path.GetDirectoryName(LogPath)

        txtDbFilename.Text = Path.GetFileName(DbPath)
        txtLogFilename.Text = Path.GetFileName(LogPath)

        LoadFlag = True
    End Sub

    Private Sub SetDbNameForm_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SaveSetting
        DatabaseName = txtDatabaseName.Text
        DbName = txtDbName.Text
        LogName = txtLogName.Text
        ' Rebuilt with a backslash: folder C:\Data and file Sales.mdf give C:\Data\Sales.mdf.
        DbPath = txtDbPath.Text & "\" & txtDbFilename.Text
        LogPath = txtLogPath.Text & "\" & txtLogFilename.Text
    End Sub

    Private Sub btnSetSqlPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSqlPath.Click
        ' The log folder is set to the same default folder.
        txtDbPath.Text = BackupRestore.GetDefaultSqlDataPath(cn)
        txtLogPath.Text = txtDbPath.Text
    End Sub

    Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabaseName.DoubleClick, txtDbName.DoubleClick, txtLogName.DoubleClick, txtDbFilename.DoubleClick, txtLogFilename.DoubleClick
        CType(sender, TextBox).ReadOnly = False
    End Sub

    Private Sub txtDatabaseName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.TextChanged
        If LoadFlag Then
            ' After load, the name Sales gives Sales.mdf and Sales_log.LDF.
            txtDbFilename.Text = txtDatabaseName.Text & ".mdf"
            txtLogFilename.Text = txtDatabaseName.Text & "_log.LDF"
        End If
    End Sub

End Class
