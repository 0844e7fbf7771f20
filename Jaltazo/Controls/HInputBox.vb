' Builds an input field from a label with a single-line text box to its right, keeping the control
' as tall as the text box and giving the text box whatever width the label leaves. The InputType
' value drives two separate steps: SetInputType picks the text box's IME mode when the property is
' set, and the KeyPress handler filters each typed character by the same value. Text box events
' are raised again as this control's own events before any filtering happens, and KeyDown is then
' passed to HControl.SelectNextControl.
Imports System.ComponentModel

Namespace Controls
<ToolboxBitmap(GetType(HString), _
    "HInputBox.bmp")> _
Public Class HInputBox

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#Region "        宣言"
    ''' <summary>
    ''' Kept as a plain integer and cast back to Forms.InputType by the property, so the starting
    ''' value is whichever enum member has the value 0.
    ''' </summary>
    Dim _InputType As Int32 = 0
    Dim _TextAutoSize As Boolean
#End Region

#Region "    InputType"
    ''' <summary>
    ''' Setting this applies the IME mode at once through SetInputType, while the key filter reads
    ''' the property on every keystroke, so a change affects the very next key.
    ''' </summary>
    <Description("入力形式")> _
    Public Property InputType() As Forms.InputType

        Get
            Return CType(_InputType, Forms.InputType)
        End Get
        Set(ByVal Value As Forms.InputType)
            _InputType = Value
            SetInputType()
        End Set

    End Property

#End Region

#Region "    Label"
    ''' <summary>
    ''' LabelText, LabelWidth and LabelAutoSize all act on this same label object.
    ''' </summary>
    Public Property Label() As System.Windows.Forms.Label

        Get
            Return lblLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            lblLabel = Value
        End Set

    End Property

    Public Property LabelText() As String

        Get
            Return lblLabel.Text
        End Get
        Set(ByVal Value As String)
            lblLabel.Text = Value
        End Set

    End Property

    ''' <summary>
    ''' Changing the width raises the label's Resize event, which runs fncLayout again and resizes
    ''' the text box to fill the rest of the control.
    ''' </summary>
    Public Property LabelWidth() As Int32

        Get
            Return Label.Width
        End Get
        Set(ByVal Value As Int32)
            Label.Width = Value
        End Set

    End Property

    Public Property LabelAutoSize() As Boolean

        Get
            Return Label.AutoSize
        End Get
        Set(ByVal Value As Boolean)
            Label.AutoSize = Value
        End Set

    End Property

#End Region

#Region "    Text"
    Public Property TextBox() As System.Windows.Forms.TextBox

        Get
            Return txtText
        End Get
        Set(ByVal Value As System.Windows.Forms.TextBox)
            txtText = Value
        End Set

    End Property

    ''' <summary>
    ''' Reads and writes the inner text box's content, not the caption of the user control itself.
    ''' </summary>
    Public Property Text() As String

        Get
            Return txtText.Text
        End Get
        Set(ByVal Value As String)
            txtText.Text = Value
        End Set

    End Property

    ''' <summary>
    ''' A width set here lasts only until fncLayout next runs, because that routine recomputes the
    ''' text box width from the control and label widths.
    ''' </summary>
    Public Property TextWidth() As Int32

        Get
            Return TextBox.Width
        End Get
        Set(ByVal Value As Int32)
            TextBox.Width = Value
        End Set

    End Property

    Public Property TextAutoSize() As Boolean

        Get
            Return _TextAutoSize
        End Get
        Set(ByVal Value As Boolean)
            _TextAutoSize = Value
        End Set

    End Property

#End Region

#Region "    レイアウト"
    Private Sub HInputBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The style is set before the first layout, so the control can take a transparent
        ' BackColor from load time on.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Call fncLayout()

    End Sub

    ''' <summary>
    ''' Any resize of the whole control lays the children out again, so the text box stretches or
    ''' shrinks with it.
    ''' </summary>
    Private Sub HInputBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        Call fncLayout()

    End Sub

    ''' <summary>
    ''' Handling the label's Resize keeps the text box starting exactly where the label ends, even
    ''' when AutoSize changes the label's width after its text changes.
    ''' </summary>
    Private Sub lblLabel_Resize(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblLabel.Resize

        Call fncLayout()

    End Sub

    ''' <summary>
    ''' Example: with the control 300 wide, the label 100 wide and the text box 20 high, the control
    ''' and the label become 20 high, and the text box is placed at left 100 with width 200.
    ''' </summary>
    Private Sub fncLayout()

        '********テキストボックスは１行のみの入力を前提とする********
        '高さ
        Me.Height = TextBox.Height

        '高さ
        Label.Height = TextBox.Height

        'ラベル横にテキスト入力ボックス配置
        TextBox.Left = Label.Width

        'テキストボックスの幅
        TextBox.Width = Me.Width - Label.Width

    End Sub

#End Region

#Region "    入力タイプ別のコントロール"
    ''' <summary>
    ''' Alpha, Numeric and NumericAlpha switch the IME off so that keys arrive as direct characters
    ''' the KeyPress filter can check; ZipCode, TelFax and Email have no case here and leave the
    ''' ImeMode as it was.
    ''' </summary>
    Private Sub SetInputType()

        Select Case InputType

            Case Forms.InputType.NoControl
                TextBox.ImeMode = ImeMode.NoControl

            Case Forms.InputType.Off
                TextBox.ImeMode = ImeMode.Off

            Case Forms.InputType.Hiragana
                TextBox.ImeMode = ImeMode.Hiragana

            Case Forms.InputType.Katakana
                TextBox.ImeMode = ImeMode.Katakana

            Case Forms.InputType.KatakanaHalf
                TextBox.ImeMode = ImeMode.KatakanaHalf

            Case Forms.InputType.Alpha
                TextBox.ImeMode = ImeMode.Off

            Case Forms.InputType.Numeric
                TextBox.ImeMode = ImeMode.Off

            Case Forms.InputType.NumericAlpha
                TextBox.ImeMode = ImeMode.Off

        End Select

    End Sub

#End Region

#Region "    Text_Changed"
    Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' The sender passed on is the inner text box, not this control.
    ''' </summary>
    Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.TextChanged

        RaiseEvent TextChanged(sender, e)

    End Sub
#End Region

#Region "    Text_KeyPress"
    Event TextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Private Sub txtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtText.KeyPress

        ' Subscribers receive every key before filtering and may set e.Handled themselves; the
        ' filter below only ever sets Handled to True and never clears it.
        RaiseEvent TextKeyPress(sender, e)
        ' Control characters such as Backspace pass every filter below.
        If Char.IsControl(e.KeyChar) Then Return

        'キーが文字列で押された場合
        Select Case InputType

            ' The IME-driven modes accept any character, since the IME mode already shapes the
            ' input.
            Case Forms.InputType.Off

            Case Forms.InputType.NoControl

            Case Forms.InputType.Hiragana

            Case Forms.InputType.Katakana

            Case Forms.InputType.KatakanaHalf

            ' Only ASCII letters pass, so "1", a space or an accented letter is dropped.
            Case Forms.InputType.Alpha
                Select Case e.KeyChar
                    Case "a"c To "z"c
                    Case "A"c To "Z"c
                    Case Else
                        e.Handled = True
                End Select

            Case Forms.InputType.Numeric
                Select Case e.KeyChar
                    Case "0"c To "9"c
                    Case Else
                        e.Handled = True
                End Select

            Case Forms.InputType.NumericAlpha
                Select Case e.KeyChar
                    Case "a"c To "z"c
                    Case "A"c To "Z"c
                    Case "0"c To "9"c
                    Case Else
                        e.Handled = True
                End Select

            ' Only digits and the hyphen pass; "." and "/" are rejected just like any other
            ' character.
            Case Forms.InputType.ZipCode
                Select Case e.KeyChar
                    Case "1"c To "9"c
                    Case "0"c
                    Case "-"c
                    Case "."c, "/"c
                        e.Handled = True
                    Case Else
                        e.Handled = True
                End Select

            Case Forms.InputType.TelFax
                Select Case e.KeyChar
                    Case "1"c To "9"c
                    Case "0"c
                    Case "-"c
                    Case "."c, "/"c
                        e.Handled = True
                    Case Else
                        e.Handled = True
                End Select

            ' Each character is checked by itself and never its position, so a string such as
            ' "a@@b" can still be typed.
            Case Forms.InputType.Email
                Select Case e.KeyChar
                    Case "a"c To "z"c
                    Case "A"c To "Z"c
                    Case "0"c To "9"c
                    Case "-"c, "_"c, "@"c, "."c
                    Case Else
                        e.Handled = True
                End Select
        End Select

    End Sub
#End Region

#Region "    Text_Click"
    Event TextClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Sub txtText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Click
        ' Raised with the text box as sender, like the other forwarded events.
        RaiseEvent TextClick(sender, e)
    End Sub
#End Region

#Region "    Text_DoubleClick"
    Event TextDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Sub txtText_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.DoubleClick
        RaiseEvent TextDoubleClick(sender, e)

    End Sub
#End Region

#Region "    Text_KeyDown"
    Event TextKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ''' <summary>
    ''' Subscribers see KeyDown first, so whatever they change in e is what
    ''' HControl.SelectNextControl receives along with this control.
    ''' </summary>
    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown
        RaiseEvent TextKeyDown(sender, e)

        HControl.SelectNextControl(Me, e)

    End Sub
#End Region

End Class
End Namespace
