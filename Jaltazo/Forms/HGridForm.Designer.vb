Namespace Forms
Partial Public Class HGridForm
  Inherits Jaltazo.Forms.HFunctionForm

  ' フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

  Public WithEvents grdView As System.Windows.Forms.DataGrid
  Public WithEvents lblInfo As System.Windows.Forms.Label

  '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HGridForm))
    Me.lblInfo = New System.Windows.Forms.Label()
    Me.grdView = New System.Windows.Forms.DataGrid()
    CType(Me.grdView, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'StatusBar
    '
    Me.StatusBar.Name = "StatusBar"
    '
    'FunctionKey
    '
    Me.FunctionKey.Name = "FunctionKey"
    '
    'lblInfo
    '
    Me.lblInfo.Location = New System.Drawing.Point(24, 52)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.Size = New System.Drawing.Size(784, 64)
    Me.lblInfo.TabIndex = 3
    '
    'grdView
    '
    Me.grdView.AlternatingBackColor = System.Drawing.Color.LightBlue
    Me.grdView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
          Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grdView.BackgroundColor = System.Drawing.Color.Gainsboro
    Me.grdView.CaptionBackColor = System.Drawing.Color.LightGray
    Me.grdView.DataMember = ""
    Me.grdView.HeaderForeColor = System.Drawing.SystemColors.ControlText
    Me.grdView.Location = New System.Drawing.Point(4, 116)
    Me.grdView.Name = "grdView"
    Me.grdView.SelectionBackColor = System.Drawing.Color.RoyalBlue
    Me.grdView.Size = New System.Drawing.Size(824, 424)
    Me.grdView.TabIndex = 4
    '
    'HGridForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
    Me.ClientSize = New System.Drawing.Size(832, 562)
    Me.Controls.Add(Me.grdView)
    Me.Controls.Add(Me.lblInfo)
    Me.Name = "HGridForm"
    Me.Text = "HGridForm"
    Me.Controls.SetChildIndex(Me.lblInfo, 0)
    Me.Controls.SetChildIndex(Me.grdView, 0)
    Me.Controls.SetChildIndex(Me.StatusBar, 0)
    Me.Controls.SetChildIndex(Me.FunctionKey, 0)
    CType(Me.grdView, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
