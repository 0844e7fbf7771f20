<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExecSelectCommandDialog
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSelectCommand As Jaltazo.HTextBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ExecSelectCommandDialog))
      Me.Label1 = New System.Windows.Forms.Label
      Me.txtSelectCommand = New Jaltazo.HTextBox
      Me.SuspendLayout()
      '
      'btnCancel
      '
      Me.btnCancel.BackColor = System.Drawing.Color.Transparent
      Me.btnCancel.Location = New System.Drawing.Point(316, 46)
      Me.btnCancel.Name = "btnCancel"
      Me.btnCancel.TabIndex = 2
      '
      'btnOk
      '
      Me.btnOk.BackColor = System.Drawing.Color.Transparent
      Me.btnOk.Location = New System.Drawing.Point(232, 46)
      Me.btnOk.Name = "btnOk"
      Me.btnOk.TabIndex = 1
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.BackColor = System.Drawing.Color.Transparent
      Me.Label1.Location = New System.Drawing.Point(12, 16)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(60, 15)
      Me.Label1.TabIndex = 3
      Me.Label1.Text = "SELECT文"
      '
      'txtSelectCommand
      '
      Me.txtSelectCommand.AutoWidth = False
      Me.txtSelectCommand.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
      Me.txtSelectCommand.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.txtSelectCommand.InputType = Jaltazo.HControls.InputTypes.NoControl
      Me.txtSelectCommand.Location = New System.Drawing.Point(76, 12)
      Me.txtSelectCommand.MaxByteLength = -1
      Me.txtSelectCommand.Name = "txtSelectCommand"
      Me.txtSelectCommand.SelectedBackColor = System.Drawing.Color.LightBlue
      Me.txtSelectCommand.Size = New System.Drawing.Size(304, 19)
      Me.txtSelectCommand.TabIndex = 0
      Me.txtSelectCommand.Text = ""
      Me.txtSelectCommand.Value = Nothing
      '
      'ExecSelectCommandDialog
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
      Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
      Me.ClientSize = New System.Drawing.Size(398, 76)
      Me.Controls.Add(Me.txtSelectCommand)
      Me.Controls.Add(Me.Label1)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
      Me.Name = "ExecSelectCommandDialog"
      Me.Controls.SetChildIndex(Me.Label1, 0)
      Me.Controls.SetChildIndex(Me.txtSelectCommand, 0)
      Me.Controls.SetChildIndex(Me.btnCancel, 0)
      Me.Controls.SetChildIndex(Me.btnOk, 0)
      Me.ResumeLayout(False)

    End Sub

End Class
