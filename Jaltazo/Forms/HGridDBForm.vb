' Opens and closes a database connection for a grid form, using settings read from an XML file,
' and raises AfterLoad once after the form loads. OpenDB fills Param from the file named by
' XmlFileName, builds the connection string from Param and opens Connection. CloseDB closes the
' connection only when it is open. Load starts TimerAfterLoad, and its Elapsed handler stops the
' timer before raising AfterLoad. Closing the form stops the timer and calls CloseDB.
Option Explicit On 
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Jaltazo.Forms.Dialog
Imports Jaltazo.Parameter

Namespace Forms
Public Class HGridDBForm

  Public Sub New()
    MyBase.New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化処理を追加してください。

  End Sub

  '******************************************
  'メンバー
  '******************************************

  'データベース設定
  Public Param As New HDatabase()
  ''' <summary>
  ''' OpenDB reads this name each time it runs, so point it at another file before calling OpenDB.
  ''' </summary>
  Public XmlFileName As String = Parameter.HDatabase.XML_FILENAME

  ''' <summary>データベース接続</summary>
  Public Function OpenDB() As Boolean
    ' A failure while reading the file, building the string or opening the connection is shown to
    ' the user and returned as False, so callers test the result and need not catch.
    Try
      'XMLファイルパラメータをオブジェクトに格納する
      HSerialize.Deserialize(Param, Me.XmlFileName)
      'データベース接続
      Me.Connection.ConnectionString = Jaltazo.Data.HSql.CreateConnectionString(Param)
      Me.Connection.Open()
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function

  ''' <summary>データベース切断</summary>
  Public Function CloseDB() As Boolean
    Try
      ' Because of this check, calling CloseDB on a connection that was never opened or is already
      ' closed does nothing and returns True.
      If Me.Connection.State = ConnectionState.Open Then
        Me.Connection.Close()
      End If
    Catch ex As Exception
      Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
      Return False
    End Try
    Return True
  End Function

#Region " 初期処理 "

  ''' <summary>コントロールの初期化が終わった後のイベントハンドラ定義</summary>
  Public Event AfterLoad()

  Private Sub HGridDBForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'タイマー起動
    Me.TimerAfterLoad.Enabled = True
  End Sub

  Private Sub TimerAfterLoad_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerAfterLoad.Elapsed
    'タイマー停止
    Me.TimerAfterLoad.Enabled = False
    'イベントメソッド呼び出し
    RaiseEvent AfterLoad()
  End Sub

  Private Sub HGridDBForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
  End Sub

  Private Sub HGridDBForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    ' A form closed before the timer fired raises no AfterLoad.
    Me.TimerAfterLoad.Enabled = False
    'データベース切断
    Call CloseDB()
  End Sub

#End Region

End Class
End Namespace
