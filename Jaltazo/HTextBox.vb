' Extends a text box with per-mode input filtering, a byte-length cap, focus highlighting and
' optional auto-sizing. Setting InputType does several things: it picks the IME mode and
' alignment, and for some modes it also sets MaxByteLength and AutoWidth. KeyPress then uses the
' same InputType to discard keys. MaxByteLength is shared by TextChanged, which cuts the text down
' to it, and by SetTextWidth, which sizes the box to fit that many zeros. A value of -1 turns both
' off. Enter moves focus forward and Shift+Enter moves it back through HControls.SelectNextControl
' on single-line boxes.
Option Strict On
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
<ToolboxBitmap(GetType(HControls), "HTextBox.bmp")> _
Public Class HTextBox

    ''' <summary>
    ''' Captured when the field is initialised, before InitializeComponent runs, and restored on
    ''' LostFocus, so a BackColor set later is not what focus loss brings back.
    ''' </summary>
    Private _BackColor As Color = MyBase.BackColor
    ''' <summary>
    ''' -1 means no limit: TextChanged does no truncation and SetTextWidth does no sizing.
    ''' </summary>
    Private _MaxByteLength As Integer = -1
    Private _SelectedBackColor As Color = Color.LightBlue
    Private _InputType As HControls.InputTypes = HControls.InputTypes.NoControl
    Private _AutoWidth As Boolean = False
    Private _Value As Object

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = ""
        ' Sets a fixed font name at size 9, so SetTextWidth measures with this font unless it is
        ' replaced later.
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
    End Sub


    Public Property [SelectedBackColor]() As Color
        Get
            Return Me._SelectedBackColor
        End Get
        Set(ByVal Value As Color)
            Me._SelectedBackColor = Value
        End Set
    End Property
    Public Property [MaxByteLength]() As Integer
        Get
            Return Me._MaxByteLength
        End Get
        Set(ByVal Value As Integer)
            Me._MaxByteLength = Value
            ' Resizing only happens if AutoWidth is already on, so setting MaxByteLength before
            ' AutoWidth leaves the width to the AutoWidth setter.
            If Me.AutoWidth = True And Value <> -1 Then
                SetTextWidth()
            End If
        End Set
    End Property

    Public Property [InputType]() As HControls.InputTypes
        Get
            Return Me._InputType
        End Get
        Set(ByVal Value As HControls.InputTypes)
            Me._InputType = Value

            ' Custom and any value not listed leave ImeMode and alignment as they were, and only
            ' Currency changes TextAlign to Right. Switching from Currency to Numeric therefore
            ' keeps right alignment.
            Select Case Value
                Case HControls.InputTypes.NoControl
                    Me.ImeMode = System.Windows.Forms.ImeMode.NoControl
                Case HControls.InputTypes.Off
                    Me.ImeMode = System.Windows.Forms.ImeMode.Off
                Case HControls.InputTypes.Hiragana
                    Me.ImeMode = System.Windows.Forms.ImeMode.Hiragana
                Case HControls.InputTypes.Katakana
                    Me.ImeMode = System.Windows.Forms.ImeMode.Katakana
                Case HControls.InputTypes.KatakanaHalf
                    Me.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
                Case HControls.InputTypes.Numeric
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                Case HControls.InputTypes.NumericAlpha
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                Case HControls.InputTypes.Currency
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                    Me.TextAlign = HorizontalAlignment.Right
                Case HControls.InputTypes.Custom
                Case HControls.InputTypes.ZipCode
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                    Me.TextAlign = HorizontalAlignment.Left
                    ' The order matters: MaxByteLength is set first, so that turning AutoWidth on
                    ' next sizes the box for 8 characters.
                    Me.MaxByteLength = 8
                    Me.AutoWidth = True

                Case HControls.InputTypes.TelFax
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                    Me.TextAlign = HorizontalAlignment.Left
                    ' TelFax and Email set a limit but do not enable AutoWidth, so the width
                    ' changes only if AutoWidth was already true.
                    Me.MaxByteLength = 30
                Case HControls.InputTypes.Email
                    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
                    Me.TextAlign = HorizontalAlignment.Left
                    Me.MaxByteLength = 60
            End Select


        End Set
    End Property

    Public Property [AutoWidth]() As Boolean
        Get
            Return Me._AutoWidth
        End Get
        Set(ByVal Value As Boolean)
            Me._AutoWidth = Value
            If Value Then
                SetTextWidth()
            End If
        End Set
    End Property

    Private Sub SetTextWidth()
        ' Nothing is done for an unlimited length or a multiline box, which leaves the current
        ' size untouched.
        If Me.MaxByteLength = -1 Or Me.Multiline Then Exit Sub

        Dim g As Graphics = Me.CreateGraphics()
        Dim digitsSize As SizeF
        Dim marginSize As SizeF
        Dim digits As String = ""
        Dim margin As String = "0"

        ' Builds a string of MaxByteLength zeros, for example "00000000" for ZipCode's limit of 8.
        digits = digits.PadLeft(Me.MaxByteLength, "0"c)

        digitsSize = g.MeasureString(digits, Me.Font)
        marginSize = g.MeasureString(margin, Me.Font)
        ' The new width is the measured width of the zero string plus one extra "0" as a margin,
        ' roughly nine zero-widths for a limit of 8. The height is kept.
        Me.Size = New Size(CType((digitsSize.Width + marginSize.Width), Integer), Me.Height)
        g.Dispose()

        Me.Invalidate()

    End Sub

    Public Sub AutoResize()
        SetTextWidth()
    End Sub

    Public Property [Value]() As Object
        Get
            Return Me._Value
        End Get
        Set(ByVal Value As Object)
            _Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Shift+Enter moves focus backward and plain Enter moves it forward. Both are ignored in
    ''' multiline boxes, where Enter inserts a line break.
    ''' </summary>
    Private Sub HControls_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '正移動
        If e.Shift = False Then

            If e.KeyCode = Keys.Enter Then
                If Me.Multiline = False Then
                    HControls.SelectNextControl(Me, True)
                End If
            End If
        Else
            '逆移動
            If e.Shift = True Then
                If e.KeyCode = Keys.Enter Then
                    If Me.Multiline = False Then
                        HControls.SelectNextControl(Me, False)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub HTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim s As Char = e.KeyChar

        'キーパット制
        Select Case Me.InputType
            Case HControls.InputTypes.Numeric
                ' Only digits and backspace pass. Any other character, including other control
                ' characters, is dropped by setting Handled.
                If (s >= "0"c And s <= "9"c) Or s = Chr(Keys.Back) Then

                Else
                    e.Handled = True
                End If
            ' NumericAlpha, Custom and the Case Else modes, NoControl among them, do no key
            ' filtering.
            Case HControls.InputTypes.NumericAlpha

            Case HControls.InputTypes.Currency
                ' Currency also accepts '-' and ',' so that signs and thousands separators can be
                ' typed.
                If (s >= "0"c And s <= "9"c) _
                Or s = "-"c Or s = ","c Or s = Chr(Keys.Back) Then

                Else
                    e.Handled = True
                End If
            Case HControls.InputTypes.Custom
            Case HControls.InputTypes.ZipCode
                If (s >= "0"c And s <= "9"c) Or s = "-"c Or s = Chr(Keys.Back) Then

                Else
                    e.Handled = True
                End If
            Case HControls.InputTypes.TelFax
                If (s >= "0"c And s <= "9"c) Or s = "-"c Or s = "("c Or s = ")"c Or s = Chr(Keys.Back) Then

                Else
                    e.Handled = True
                End If
            Case HControls.InputTypes.Email

                ' Only ASCII letters, digits, '-', '_', '.', '@' and backspace pass. Letters
                ' outside A–Z and a–z are rejected.
                If (s >= "0"c And s <= "9"c) Or (s >= "a"c And s <= "z"c) Or (s >= "A"c And s <= "Z"c) _
                Or s = "-"c Or s = "_"c Or s = "."c Or s = "@"c Or s = Chr(Keys.Back) Then

                Else
                    e.Handled = True
                End If
            Case Else

        End Select

    End Sub

    Private Sub HTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Read-only boxes keep their color when they gain focus.
        If Me.ReadOnly = False Then
            Me.BackColor = Me.SelectedBackColor
        End If
    End Sub

    Private Sub HTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If Me.ReadOnly = False Then
            Me.BackColor = _BackColor
        End If
    End Sub

    Private Sub HTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        If Me.MaxByteLength <> -1 Then
            ' The length is measured with HString.LenB and the text cut with MidB, so the limit
            ' counts in LenB's units rather than characters. Setting Text here raises TextChanged
            ' again.
            If Jaltazo.HString.LenB(Me.Text) > Me.MaxByteLength Then
                Me.Text = Jaltazo.HString.MidB(Me.Text, 1, Me.MaxByteLength)
                Me.SelectionLength = 0
                ' The caret is put at index MaxByteLength with nothing selected.
                Me.SelectionStart = Me.MaxByteLength
            End If
        End If

    End Sub

End Class
