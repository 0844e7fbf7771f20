' MDI main window that opens and closes a menu child window, opens a database settings dialog, and
' starts a system-info program with the application's own files. The Checked state of mnuFileMenu
' records whether m_Menu is open. Load clicks that item once so the menu opens at startup, and
' HMenuForm clears the check when it closes, which keeps the two in step. Each handler shows its
' errors through HDialog.MessageError instead of passing them on.
Option Strict On
Option Explicit On 
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports Jaltazo.Forms.Dialog
Imports Jaltazo.Parameter

Namespace Forms
Public Class HMainForm

  Public Sub New()
    MyBase.New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化処理を追加してください。
  End Sub

#Region " 初期処理 "

  '******************************************
  'メンバー
  '******************************************

  'メニュー
  Private m_Menu As New HMenuForm()

  'イベント
  Private Sub HMainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' PerformClick runs mnuFileMenu_Click while Checked is still False, so the menu window opens
    ' as soon as the main form loads.
    mnuFileMenu.PerformClick()
  End Sub

#End Region

#Region " メニュー "

  '******************************************
  'イベント処理
  '******************************************

  Private Sub mnuFileMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileMenu.Click
    Try
      If Not Me.mnuFileMenu.Checked Then
        Me.mnuFileMenu.Checked = True
        ' A form that has been closed is disposed and cannot be shown again, so a new instance is
        ' made before reopening.
        If m_Menu.IsDisposed Then
          m_Menu = New HMenuForm()
        End If
        ' MdiParent must be set before Show so the menu becomes a child inside this window,
        ' because HMenuForm casts its MdiParent to HMainForm.
        m_Menu.MdiParent = Me
        'メニュー画面を開く
        m_Menu.Show()
      Else
        ' HMenuForm's Closed handler also clears Checked, so both ways of closing leave the item
        ' unchecked.
        Me.mnuFileMenu.Checked = False
        'メニュー画面を閉じる
        m_Menu.Close()
      End If
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

  Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
    Application.Exit()
  End Sub

  Private Sub mnuToolOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolOption.Click
    Try
      'データベース設定画面を開く
      Dim frm As New Tools.HSetDatabase()
      ' The dialog is modal with this form as its owner, and the handler waits until it closes.
      frm.ShowDialog(Me)
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

  Private Sub mnuHelpSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSysInfo.Click
    Try
      'ファイル一覧を求める
      Dim listExeFiles() As String = IO.Directory.GetFiles(Application.StartupPath, "*.exe")
      ' strFiles starts as Nothing, and VB string concatenation treats Nothing as empty, so the
      ' first append yields just the first quoted path.
      Dim strFiles As String
      'プログラム実行時に渡す文字列作成
      Dim nfileNum As Integer
      ' Each full path is quoted and followed by one space, .exe files first and then .dll files.
      ' For example, C:\App\a.exe and C:\App\b.dll give "C:\App\a.exe" "C:\App\b.dll" and a space.
      For nfileNum = 0 To listExeFiles.GetUpperBound(0)
        strFiles = strFiles + """" + listExeFiles(nfileNum) + """ "
      Next
      Dim listDLLFiles() As String = IO.Directory.GetFiles(Application.StartupPath, "*.dll")
      For nfileNum = 0 To listDLLFiles.GetUpperBound(0)
        strFiles = strFiles + """" + listDLLFiles(nfileNum) + """ "
      Next
      ' HSysInfo.exe is expected in the startup folder; if it is missing, Process.Start throws and
      ' the catch shows the error.
      Process.Start((Application.StartupPath + "\HSysInfo.exe"), strFiles)
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

#End Region

End Class
End Namespace
