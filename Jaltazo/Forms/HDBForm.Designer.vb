Namespace Forms
    Partial Class HDBForm
        Inherits HFunctionForm
#Region " Windows フォーム デザイナで生成されたコード "

        'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents TimerAfterLoad As System.Timers.Timer
        'Windows フォーム デザイナで必要です。
        Private components As System.ComponentModel.IContainer

        'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HDBForm))
            Me.TimerAfterLoad = New System.Timers.Timer
            CType(Me.TimerAfterLoad, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'StatusBar
            '
            Me.StatusBar.Name = "StatusBar"
            '
            'FunctionKey
            '
            Me.FunctionKey.Name = "FunctionKey"
            '
            'TimerAfterLoad
            '
            Me.TimerAfterLoad.Interval = 500
            Me.TimerAfterLoad.SynchronizingObject = Me
            '
            'HDBForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
            Me.ClientSize = New System.Drawing.Size(832, 562)
            Me.Name = "HDBForm"
            CType(Me.TimerAfterLoad, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub

#End Region
    End Class
End Namespace
