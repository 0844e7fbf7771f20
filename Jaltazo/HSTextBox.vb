''' <summary>
''' A text box that shows no border until it is entered. The Enter event gives it a Fixed3D border
''' and LostFocus removes the border again. Enter and Shift+Enter move focus forward and backward
''' through HControls.SelectNextControl.
''' </summary>
Public Class HSTextBox

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.Text = ""
        ' The box starts without a border, so it shows one only while focused.
        Me.BorderStyle = BorderStyle.None
    End Sub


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



    ''' <summary>
    ''' Entering the box, by mouse or keyboard, shows the 3D border.
    ''' </summary>
    Private Sub HSTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        Me.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub HSTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Me.BorderStyle = BorderStyle.None
    End Sub


End Class
