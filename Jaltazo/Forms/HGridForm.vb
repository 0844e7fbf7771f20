' Sets up a grid form's function-key captions and grid colors, then lets outside handlers finish
' the setup through InitializeControl. GridView and InfoLabel give handlers and derived code
' access to grdView and lblInfo. Load sets the key captions first, then colors the grid, then
' raises the event. An exception from coloring or from any handler is shown in an error dialog
' instead of stopping the form.
Option Strict On
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Jaltazo.Forms.Dialog

Namespace Forms
Public Class HGridForm

  Public Sub New()
    MyBase.New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化処理を追加してください。

  End Sub

#Region " プロパティ "

  ''' <summary>DataGridコントロール</summary>
  Public Property GridView() As DataGrid
    Get
      Return Me.grdView
    End Get
    Set(ByVal Value As DataGrid)
      ' This replaces only the reference held in grdView; the control that was there before is not
      ' removed from the form.
      Me.grdView = Value
    End Set
  End Property

  ''' <summary>ラベルコントロール</summary>
  Public Property InfoLabel() As Label
    Get
      Return Me.lblInfo
    End Get
    Set(ByVal Value As Label)
      Me.lblInfo = Value
    End Set
  End Property

#End Region

#Region " 初期処理 "
  'コントロールの初期化イベントハンドラ定義
  Public Event InitializeControl(ByVal sender As Object, ByVal e As System.EventArgs)

  Private Sub HGridForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '**********************************
    'ファンクションキー
    '**********************************
    Me.FunctionKey.Key3.Text = "印刷"
    Me.FunctionKey.Key4.Text = "ファイル"
    Me.FunctionKey.Key5.Text = "変換"
    Me.FunctionKey.Key6.Text = "範囲"
    Me.FunctionKey.Key9.Text = "登録"
    Me.FunctionKey.Key10.Text = "設定"

    ' If SetGridColor throws, InitializeControl is never raised, and the error is only shown.
    Try
      '**********************************
      'グリッドの色をセット
      '**********************************
      JaltazoColor.SetGridColor(Me.GridView)

      '**********************************
      'イベント発生
      '**********************************
      RaiseEvent InitializeControl(sender, e)
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
    End Try
  End Sub

  Private Sub HGridForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
  End Sub

#End Region

#Region "行操作"

  Private Sub mnuCopyRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

  Private Sub mnuPasteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

  Private Sub mnuInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

  Private Sub mnuDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

#End Region

End Class
End Namespace
