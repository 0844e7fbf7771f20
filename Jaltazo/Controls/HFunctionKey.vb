' A top-docked strip of twelve function-key buttons that turns each button click into a KeyClick
' event carrying an F1–F12 key code and a caption chosen by the modifier keys held. Load copies
' the designer buttons into the _Key array, titles them, attaches FKey_Click and lays them out.
' Every other member reaches the buttons through the default Key property, so TextType and
' LayoutKeys check Me(0) and do nothing to the buttons until Load has filled the array. Resizing
' enforces a minimum width and re-lays the keys, and holding Shift switches all buttons to their
' shifted text.
Namespace Controls
<System.ComponentModel.DefaultEvent("KeyClick"), System.Drawing.ToolboxBitmap(GetType(HString), "HFunctionKey.bmp")> _
Partial Public Class HFunctionKey

    Public Class KeyLabel
        Public F3_Print As String = "印刷"
        Public F4_File As String = "ファイル"
        Public F5_Execute As String = "実行"
        Public F5_Apply As String = "更新"
        Public F6_Select As String = "選択"
        Public F9_Save As String = "登録"
        Public F10_Setting As String = "設定"
        Public F12_Close As String = "閉じる"
    End Class

    Public Event KeyClick(ByVal sender As Object, ByVal e As HKeyEventArgs)

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Const BUTTON_NUM As Integer = 12
    Private Const KEY_WIDTH As Integer = 62

    ''' <summary>
    ''' Index 0 to 11 maps to F1 to F12. Every slot is Nothing until Load runs.
    ''' </summary>
    Private _Key(BUTTON_NUM - 1) As HFunctionKeyButton
    Private _TextType As HFunctionKeyButton.TextTypes = HFunctionKeyButton.TextTypes.Normal

    Private Sub FunctionKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _Key(0) = Key1 : _Key(1) = Key2 : _Key(2) = Key3
        _Key(3) = Key4 : _Key(4) = Key5 : _Key(5) = Key6
        _Key(6) = Key7 : _Key(7) = Key8 : _Key(8) = Key9
        _Key(9) = Key10 : _Key(10) = Key11 : _Key(11) = Key12
        Dim i As Integer

        For i = 0 To BUTTON_NUM - 1
            ' Titles follow the index, so index 0 becomes "F1" and index 11 becomes "F12".
            Me(i).Title = "F" & CStr(i + 1)
            AddHandler _Key(i).Click, AddressOf FKey_Click
        Next
        ' キーの配置
        Call LayoutKeys()
        Dock = System.Windows.Forms.DockStyle.Top
        Me(BUTTON_NUM - 1).Text = "閉じる"
    End Sub

    Public Property TextType() As HFunctionKeyButton.TextTypes
        Get
            Return _TextType
        End Get
        Set(ByVal Value As HFunctionKeyButton.TextTypes)
            _TextType = Value
            ' Before Load, a new value is only stored. Load does not push it onto the buttons
            ' afterwards.
            If Not Me(0) Is Nothing Then
                ' Any value other than Normal is applied to the buttons as Shift.
                If Value = HFunctionKeyButton.TextTypes.Normal Then
                    Dim i As Integer
                    For i = 0 To BUTTON_NUM - 1
                        Me(i).TextType = HFunctionKeyButton.TextTypes.Normal
                    Next
                Else
                    Dim i As Integer
                    For i = 0 To BUTTON_NUM - 1
                        Me(i).TextType = HFunctionKeyButton.TextTypes.Shift
                    Next
                End If
                Invalidate()
            End If
        End Set
    End Property

    Private Sub LayoutKeys()
        Dim x, i As Integer

        If Me(0) Is Nothing Then Exit Sub
        ' キーの配置 
        x = 24
        For i = 0 To (BUTTON_NUM - 1)
            Me(i).Size = New System.Drawing.Size(KEY_WIDTH, 34)
            Me(i).Location = New System.Drawing.Point(x, 1)
            x += Me(i).Size.Width
            ' Keys are 62 wide, starting at x = 24, with a 10-pixel gap after F4 and after F8. F12
            ' therefore starts at 24 + 11 × 62 + 20 = 726 and ends at 788.
            If i = 3 Or i = 7 Then
                x += 10
            End If
        Next

    End Sub

    ' 0〜11
    Default Public Property Key(ByVal index As Integer) As HFunctionKeyButton
        Get
            ' There is no range check, so an index outside 0–11 throws IndexOutOfRangeException.
            Key = _Key(index)
        End Get
        Set(ByVal Value As HFunctionKeyButton)
            _Key(index) = Value
            Invalidate()
        End Set
    End Property

    Public Property KeyAll() As HFunctionKeyButton()
        Get
            Return _Key
        End Get
        Set(ByVal value As HFunctionKeyButton())
            ' The caller's array is stored itself, not copied, so later changes to it show through
            ' Key.
            _Key = value
            Invalidate()
        End Set
    End Property

    Private Sub FKey_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim keyCode As Keys
        Dim keyName As String

        ' The sender is matched by Name, so button names must be distinct. The first matching case
        ' wins, and a sender with no match leaves keyCode at Keys.None.
        keyName = DirectCast(sender, HFunctionKeyButton).Name
        Select Case keyName
            Case Me(0).Name
                keyCode = Keys.F1
            Case Me(1).Name
                keyCode = Keys.F2
            Case Me(2).Name
                keyCode = Keys.F3
            Case Me(3).Name
                keyCode = Keys.F4
            Case Me(4).Name
                keyCode = Keys.F5
            Case Me(5).Name
                keyCode = Keys.F6
            Case Me(6).Name
                keyCode = Keys.F7
            Case Me(7).Name
                keyCode = Keys.F8
            Case Me(8).Name
                keyCode = Keys.F9
            Case Me(9).Name
                keyCode = Keys.F10
            Case Me(10).Name
                keyCode = Keys.F11
            Case Me(11).Name
                keyCode = Keys.F12
        End Select
        Dim e1 As New HKeyEventArgs
        e1.Keys = keyCode
        'キー入力をトラップできる
        e1.Text = DirectCast(sender, HFunctionKeyButton).Text
        ' Later checks override the caption set by earlier ones. With Shift+Ctrl, Shift and
        ' Control are both True but Text ends up empty.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            e1.Shift = True
            e1.Text = DirectCast(sender, HFunctionKeyButton).TextShift
        End If
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            e1.Control = True
            e1.Text = ""
        End If
        If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            e1.Alt = True
            e1.Text = ""
        End If
        ' Handled always starts as False for each click.
        e1.Handled = False
        Invalidate()
        RaiseEvent KeyClick(sender, e1)
    End Sub

    Private Sub FunctionKey_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The keys end at 788 (see LayoutKeys).
        Dim MIN_RESIZE_X As Integer = 788

        ' 788 is where LayoutKeys ends the last key, so a narrower control would clip F12.
        If Width < MIN_RESIZE_X Then
            Width = MIN_RESIZE_X
        End If
        Call LayoutKeys()
    End Sub

    Private Sub FunctionKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Shift text is only set while Shift is held. KeyUp restores Normal once Shift is
        ' released.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            TextType = HFunctionKeyButton.TextTypes.Shift
        End If
        Invalidate()
    End Sub

    Private Sub FunctionKey_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift Then
            TextType = HFunctionKeyButton.TextTypes.Normal
        End If
        Invalidate()
    End Sub

End Class
End Namespace
