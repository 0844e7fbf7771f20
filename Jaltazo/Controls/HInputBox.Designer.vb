Namespace Controls
Partial Class HInputBox
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblLabel = New System.Windows.Forms.Label
        Me.txtText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(48, 20)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "ラベル"
        Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(92, 0)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(108, 19)
        Me.txtText.TabIndex = 1
        Me.txtText.Text = ""
        '
        'HInputBox
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "HInputBox"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
