<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayTextForm
    Inherits Jaltazo.Forms.HFunctionForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents DisplayTextBox As Jaltazo.HTextBox

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DisplayTextForm))
      Me.DisplayTextBox = New Jaltazo.HTextBox
      Me.SuspendLayout()
      '
      'FunctionKey
      '
      Me.FunctionKey.Name = "FunctionKey"
      '
      'StatusBar
      '
      Me.StatusBar.Name = "StatusBar"
      '
      'DisplayTextBox
      '
      Me.DisplayTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
      Me.DisplayTextBox.AutoWidth = False
      Me.DisplayTextBox.BackColor = System.Drawing.SystemColors.Window
      Me.DisplayTextBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
      Me.DisplayTextBox.InputType = Jaltazo.HControls.InputTypes.NoControl
      Me.DisplayTextBox.Location = New System.Drawing.Point(12, 52)
      Me.DisplayTextBox.MaxByteLength = -1
      Me.DisplayTextBox.Multiline = True
      Me.DisplayTextBox.Name = "DisplayTextBox"
      Me.DisplayTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
      Me.DisplayTextBox.SelectedBackColor = System.Drawing.SystemColors.Window
      Me.DisplayTextBox.Size = New System.Drawing.Size(804, 476)
      Me.DisplayTextBox.TabIndex = 3
      Me.DisplayTextBox.Text = ""
      Me.DisplayTextBox.Value = Nothing
      '
      'DisplayTextForm
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
      Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
      Me.ClientSize = New System.Drawing.Size(832, 562)
      Me.Controls.Add(Me.DisplayTextBox)
      Me.Name = "DisplayTextForm"
      Me.Controls.SetChildIndex(Me.DisplayTextBox, 0)
      Me.Controls.SetChildIndex(Me.StatusBar, 0)
      Me.Controls.SetChildIndex(Me.FunctionKey, 0)
      Me.ResumeLayout(False)

    End Sub

End Class
