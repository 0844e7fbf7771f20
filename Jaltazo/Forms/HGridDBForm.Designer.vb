Namespace Forms
Partial Public Class HGridDBForm
  Inherits Jaltazo.Forms.HGridForm

  ' フォームが dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
  Overloads Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  ' Windows フォーム デザイナで必要です。
  Private components As System.ComponentModel.IContainer

  Friend WithEvents TimerAfterLoad As System.Timers.Timer
  Public WithEvents Connection As System.Data.SqlClient.SqlConnection

  '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HGridDBForm))
    Me.TimerAfterLoad = New System.Timers.Timer()
    Me.Connection = New System.Data.SqlClient.SqlConnection()
    CType(Me.grdView, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TimerAfterLoad, System.ComponentModel.ISupportInitialize).BeginInit()
    '
    'grdView
    '
    Me.grdView.Name = "grdView"
    '
    'lblInfo
    '
    Me.lblInfo.BackColor = System.Drawing.Color.Transparent
    Me.lblInfo.Name = "lblInfo"
    '
    'FunctionKey
    '
    Me.FunctionKey.Name = "FunctionKey"
    '
    'StatusBar
    '
    Me.StatusBar.Name = "StatusBar"
    '
    'TimerAfterLoad
    '
    Me.TimerAfterLoad.Interval = 500
    Me.TimerAfterLoad.SynchronizingObject = Me
    '
    'HGridDBForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
    Me.ClientSize = New System.Drawing.Size(832, 562)
    Me.Name = "HGridDBForm"
    CType(Me.grdView, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TimerAfterLoad, System.ComponentModel.ISupportInitialize).EndInit()

  End Sub

End Class
End Namespace
