''' <summary>
''' A date-time picker that turns the input method editor off when it is built, so keys reach the
''' control without conversion. Enter moves focus to the next control and Shift+Enter to the
''' previous one, through HControls.SelectNextControl.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(HControls), "HDateTimePicker.bmp")> Public Class HDateTimePicker

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.ImeMode = Windows.Forms.ImeMode.Off

    End Sub

    ''' <summary>
    ''' The same Enter and Shift+Enter focus handling as the other H controls.
    ''' </summary>
    Private Sub HControls_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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

    Private Sub HDateTimePicker_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = " " Then
        End If
    End Sub


End Class
