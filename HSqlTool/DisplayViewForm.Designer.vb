<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayViewForm
    Inherits Jaltazo.Forms.HFunctionForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents GridView As Jaltazo.HDataGrid

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DisplayViewForm))
      Me.GridView = New Jaltazo.HDataGrid
      CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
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
      'GridView
      '
      Me.GridView.AlternatingBackColor = System.Drawing.Color.LightBlue
      Me.GridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
      Me.GridView.BackgroundColor = System.Drawing.Color.Gainsboro
      Me.GridView.CaptionBackColor = System.Drawing.Color.LightGray
      Me.GridView.DataMember = ""
      Me.GridView.HeaderForeColor = System.Drawing.SystemColors.ControlText
      Me.GridView.Location = New System.Drawing.Point(12, 60)
      Me.GridView.Name = "GridView"
      Me.GridView.SelectionBackColor = System.Drawing.Color.RoyalBlue
      Me.GridView.Size = New System.Drawing.Size(812, 468)
      Me.GridView.TabDirection = Jaltazo.HDataGrid.TabDirections.Horizontal
      Me.GridView.TabIndex = 3
      '
      'DisplayViewForm
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
      Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
      Me.ClientSize = New System.Drawing.Size(832, 562)
      Me.Controls.Add(Me.GridView)
      Me.Name = "DisplayViewForm"
      Me.Controls.SetChildIndex(Me.GridView, 0)
      Me.Controls.SetChildIndex(Me.StatusBar, 0)
      Me.Controls.SetChildIndex(Me.FunctionKey, 0)
      CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

    End Sub

End Class
