''' <summary>
''' A radio button that sets its back color to Transparent when it would otherwise keep the system
''' Control color. Enter moves focus forward and Shift+Enter moves it backward through
''' HControls.SelectNextControl.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(HControls), "HRadioButton.bmp")> Public Class HRadioButton

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        If BackColor.Equals(System.Drawing.SystemColors.Control) Then
            ' Only the default SystemColors.Control is replaced; any other color from
            ' InitializeComponent is kept.
            BackColor = System.Drawing.Color.Transparent
        End If
    End Sub

    ''' <summary>キーイベント関連</summary>
    Private Sub HControls_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown

        If Not e.Shift Then
            If e.KeyCode = Keys.Enter Then
                HControls.SelectNextControl(Me)
            End If
        ElseIf e.Shift Then
            If e.KeyCode = Keys.Enter Then
                HControls.SelectNextControl(Me, False)
            End If
        End If

    End Sub

End Class
