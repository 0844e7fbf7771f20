Imports Jaltazo.Controls

Namespace Forms
    Partial Class HFunctionForm
        Inherits System.Windows.Forms.Form

        Public WithEvents StatusBar As System.Windows.Forms.StatusBar
        Public WithEvents FunctionKey As Controls.HFunctionKey
#Region " Windows フォーム デザイナによって生成されたコード "

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。   
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.StatusBar = New System.Windows.Forms.StatusBar()
            Me.FunctionKey = New Controls.HFunctionKey()
            Me.SuspendLayout()
            '
            'StatusBar
            '
            Me.StatusBar.Location = New System.Drawing.Point(0, 540)
            Me.StatusBar.Name = "StatusBar"
            Me.StatusBar.Size = New System.Drawing.Size(832, 22)
            Me.StatusBar.TabIndex = 1
            '
            'FunctionKey
            '
            Me.FunctionKey.BackColor = System.Drawing.Color.White
            Me.FunctionKey.Dock = System.Windows.Forms.DockStyle.Top
            Me.FunctionKey.Location = New System.Drawing.Point(0, 0)
            Me.FunctionKey.Name = "FunctionKey"
            Me.FunctionKey.Size = New System.Drawing.Size(832, 38)
            Me.FunctionKey.TabIndex = 2
            Me.FunctionKey.TabStop = False
            Me.FunctionKey.TextType = HFunctionKeyButton.TextTypes.Normal
            '
            'HFunctionForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(832, 562)
            Me.Controls.Add(Me.FunctionKey)
            Me.Controls.Add(Me.StatusBar)
            Me.KeyPreview = True
            Me.Name = "HFunctionForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "ファンクションキー"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Me.ResumeLayout(False)

        End Sub

#End Region
    End Class
End Namespace
