Option Strict On
Option Explicit On 

Partial Public Class HTextBoxButtonMainSub

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイン機能を使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    Public WithEvents TextBox As HTextBoxMainSub
    Public WithEvents Button As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox = New HTextBoxMainSub
        Me.Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TextBox.Name = "TextBox"
        Me.TextBox.Size = New System.Drawing.Size(115, 19)
        Me.TextBox.TabIndex = 0
        Me.TextBox.Text2 = ""
        '
        'Button
        '
        Me.Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button.Location = New System.Drawing.Point(120, 0)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(30, 19)
        Me.Button.TabIndex = 1
        Me.Button.TabStop = False
        Me.Button.Text = "..."
        '
        'HTextBoxButtonMainSub
        '
        Me.Controls.Add(Me.Button)
        Me.Controls.Add(Me.TextBox)
        Me.Name = "HTextBoxButtonMainSub"
        Me.Size = New System.Drawing.Size(150, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
