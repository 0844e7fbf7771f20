' Menu child window that saves a reference to its HMainForm parent on load, and on close unchecks
' the parent's menu item so the next click reopens it.
Option Strict On
Option Explicit On 
Imports System
Imports System.Windows.Forms
Imports Jaltazo.Forms.Dialog

Namespace Forms
Public Class HMenuForm

  Public Sub New()
    MyBase.New()

    ' この呼び出しは、Windows フォームデザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化処理を
    ' 追加してください。
  End Sub

  Private m_fMain As HMainForm

  Private Sub HMenuForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'メインフォームの設定
    Try
      ' If the form has no parent, m_fMain stays Nothing, and the Closed handler's access then
      ' fails into its catch.
      m_fMain = CType(Me.MdiParent, HMainForm)
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

  Private Sub HMenuForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    Try
      ' This keeps the parent's toggle in step when the menu is closed by its own close box rather
      ' than from the main menu.
      m_fMain.mnuFileMenu.Checked = False
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

End Class
End Namespace
