''' <summary>
''' A combo box that starts with empty text. Enter moves focus forward and Shift+Enter moves it
''' backward through HControls.SelectNextControl. While DropDownWithSpaceKey is true, which is the
''' default, the Space key opens or closes the drop-down list instead of being typed.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(HControls), "HComboBox.bmp")> Public Class HComboBox

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.Text = ""

    End Sub

#Region " パブリックプロパティ "

    ''' <summary>スペースキーでドロップダウンするかどうか</summary>
    Public Property DropDownWithSpaceKey() As Boolean
        Get
            Return _DropDownWithSpaceKey
        End Get
        Set(ByVal Value As Boolean)
            _DropDownWithSpaceKey = Value
        End Set
    End Property
    ''' <summary>
    ''' True by default, so Space opens the list unless this is switched off.
    ''' </summary>
    Private _DropDownWithSpaceKey As Boolean = True

#End Region

    ''' <summary>キーイベント関連</summary>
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

    ''' <summary>スペースキーでドロップダウンする</summary>
    Private Sub HComboBox_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Me.KeyPress

        ' Each Space press flips DroppedDown: a closed list opens and an open list closes. Setting
        ' Handled keeps the space out of the text. When the option is off, the space passes
        ' through unchanged.
        If e.KeyChar = " " Then
            If DropDownWithSpaceKey = True Then
                If Not Me.DroppedDown Then
                    Me.DroppedDown = True
                Else
                    Me.DroppedDown = False
                End If
                e.Handled = True
            Else
            End If
        Else
        End If

    End Sub

End Class
