Option Strict On

Partial Class HTextBoxButton
    Inherits System.Windows.Forms.UserControl

    Public WithEvents TextBox As HTextBox
    Public WithEvents Button As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    ' UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox = New Jaltazo.HTextBox
        Me.Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox.AutoWidth = True
        Me.TextBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.TextBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBox.InputType = HControls.InputTypes.Off
        Me.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TextBox.MaxByteLength = 10
        Me.TextBox.Name = "TextBox"
        Me.TextBox.SelectedBackColor = System.Drawing.Color.LightBlue
        Me.TextBox.Size = New System.Drawing.Size(112, 19)
        Me.TextBox.TabIndex = 0
        Me.TextBox.Text = ""
        '
        'Button
        '
        Me.Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button.Location = New System.Drawing.Point(114, 0)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(30, 19)
        Me.Button.TabIndex = 1
        Me.Button.TabStop = False
        Me.Button.Text = "..."
        '
        'HTextBoxButton
        '
        Me.Controls.Add(Me.Button)
        Me.Controls.Add(Me.TextBox)
        Me.Name = "HTextBoxButton"
        Me.Size = New System.Drawing.Size(144, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
