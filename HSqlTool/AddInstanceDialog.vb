Imports Jaltazo.Forms.Dialog
Imports Microsoft.VisualBasic.ApplicationServices
Imports Jaltazo.Forms

Public Class AddInstanceDialog
    Inherits HOptionDialog

    ''' <summary>
    ''' Stays empty until the base dialog raises SaveSetting, which fills it from the instance list.
    ''' </summary>
    Public InstanceName As String = ""


    Private Sub AddInstanceDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load only switches the timer on, so the slow server enumeration runs on the first tick
        ' after Load has returned.
        Me.TimerAfterLoad.Enabled = True

    End Sub

    Private Sub TimerAfterLoad_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAfterLoad.Tick
        ' The timer is disabled first so the enumeration runs once per load; any exception is
        ' swallowed, leaving the list as it was.
        Me.TimerAfterLoad.Enabled = False
        Try
            Call AddInstance()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub AddInstance()
        'インスタンス一覧を取得する
        Dim ProgressDlg As Jaltazo.Forms.Dialog.HStatusBarForm
        ProgressDlg = New Jaltazo.Forms.Dialog.HStatusBarForm
        ProgressDlg.Message = "インスタンス一覧取得中..."
        ProgressDlg.Show()
        ' DoEvents lets the progress form paint before the blocking COM call.
        Application.DoEvents()

        'VBAを利用してDMOにアクセス

        '[1]
        'インスタンスを取得
        Dim i As Integer
        Dim Servers, SQLApp
        Dim j As Integer
        Try
            ' This is late-bound COM: if SQLDMO cannot be created, the catch closes the progress
            ' form and returns without touching the list.
            SQLApp = CreateObject("SQLDMO.Application")
            Servers = SQLApp.ListAvailableSQLServers
            i = CInt(Servers.count)
            Me.InstanceList.Items.Clear()
            ' The DMO collection is indexed from 1 to its count, so a count of zero clears the
            ' list and adds nothing.
            For j = 1 To i
                Me.InstanceList.Items.Add(Servers.Item(j))
            Next j
            Servers = Nothing
            SQLApp = Nothing
        Catch ex As Exception
            ProgressDlg.Close()
            Exit Sub
        End Try
        ProgressDlg.Close()

    End Sub

    Private Sub AddInstanceDialog_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SaveSetting
        ' This takes whatever text the list holds, selected or typed, in upper case.
        Me.InstanceName = Me.InstanceList.Text.ToUpper

    End Sub
End Class
