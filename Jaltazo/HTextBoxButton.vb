' Combines a text box and a button into one control and forwards the inner text box's events as
' its own Text-prefixed events. Clicking the button, double-clicking the text, or pressing
' Ctrl+Enter all go through PerformButtonClick. That raises ButtonClick, and unless a handler
' cancels it, moves focus forward and raises OnOk. Plain Enter first left-pads the text when
' PadLeft is on, then moves focus forward and raises OnOk. AutoResize keeps the control's height
' equal to the text box's height and its width equal to the text box plus the button.
Option Strict On
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel

<DefaultEvent("ButtonClick"), DefaultProperty("Text"), ToolboxBitmap(GetType(HControls), "HTextBoxButton.bmp")> _
Public Class HTextBoxButton

    Public Event TextBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event OnOk(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ButtonClick(ByVal sender As Object, ByVal e As HControls.HTextBoxButtonEventArgs)
    Public Event TextBoxClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBoxKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBoxDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBoxEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBoxKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBoxKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    Private _SelectedBackColor As Color = Color.LightBlue
    Private _BackColor As Color = Color.White
    Private _PadLeft As Boolean = False
    Private _PadLeftChar As Char = "0"c

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Only the default Control background is replaced with transparency, so a color already
        ' set in the designer is kept.
        If Me.BackColor.Equals(SystemColors.Control) Then
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
            Me.Button.BackColor = Color.Transparent
        End If
        ' Sets the inner box to InputType Off, which turns the IME off and applies no key
        ' filtering.
        Me.TextBox.InputType = HControls.InputTypes.Off

    End Sub

    ''' <summary>
    ''' Text reads and writes the inner box's text, so its TextChanged and byte-length truncation
    ''' apply to values set here.
    ''' </summary>
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return Me.TextBox.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBox.Text = Value
        End Set
    End Property

    Public Property SelectedBackColor() As Color
        Get
            Return _SelectedBackColor
        End Get
        Set(ByVal Value As Color)
            _SelectedBackColor = Value
        End Set
    End Property


    Public Property [PadLeft]() As Boolean
        Get
            Return _PadLeft
        End Get
        Set(ByVal Value As Boolean)
            _PadLeft = Value
        End Set
    End Property

    Public Property [PadLeftChar]() As Char
        Get
            Return _PadLeftChar
        End Get
        Set(ByVal Value As Char)
            _PadLeftChar = Value
        End Set
    End Property

    Private Sub HTextBoxButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub HTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.GotFocus
        Me.TextBox.BackColor = Me.SelectedBackColor
    End Sub

    ''' <summary>
    ''' Restores this control's White default regardless of ReadOnly. The inner box also handles its
    ''' own focus events, so both handlers set the color.
    ''' </summary>
    Private Sub HTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.LostFocus
        Me.TextBox.BackColor = _BackColor
    End Sub

    Private Sub HTextBoxButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        AutoResize()
    End Sub

    Private Sub TextBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.SizeChanged
        AutoResize()
    End Sub

    ''' <summary>
    ''' This is called from the Resize and SizeChanged handlers and itself changes sizes. The
    ''' inequality checks stop the re-entry once the sizes are stable.
    ''' </summary>
    Public Sub AutoResize()
        If Me.Size.Height <> Me.TextBox.Height Then
            Me.Size = New Size(Me.Size.Width, Me.TextBox.Height)
        End If

        ' Lets the inner box recompute its AutoWidth size first, so the button position and total
        ' width below use its final width.
        TextBox.AutoResize()
        Me.Button.Left = Me.TextBox.Width
        Dim w As Integer = Me.TextBox.Width + Me.Button.Width
        If Me.Size.Width <> w Then
            Me.Size = New Size(w, Me.Size.Height)
        End If
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button.Click
        PerformButtonClick(sender, e)
    End Sub

    Private Sub PerformButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A new args object is made each time, so Cancel starts as whatever its constructor sets,
        ' and ButtonClick handlers decide whether focus moves on.
        Dim eNew As New HControls.HTextBoxButtonEventArgs()
        RaiseEvent ButtonClick(sender, eNew)
        If Not eNew.Cancel Then
            HControls.SelectNextControl(Me, True)
            ' OnOk receives the original event args, not the cancellable ones.
            RaiseEvent OnOk(sender, e)
        End If
    End Sub

    Private Sub TextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Click
        RaiseEvent TextBoxClick(sender, e)
    End Sub
    Private Sub TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.DoubleClick
        RaiseEvent TextBoxDoubleClick(sender, e)
        ' A double-click first raises TextBoxDoubleClick and then follows the same cancellable
        ' path as a button click.
        PerformButtonClick(sender, e)
    End Sub

    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Enter
        RaiseEvent TextBoxEnter(sender, e)

    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
        RaiseEvent TextBoxKeyDown(sender, e)
        ' KeyCode 13 is Keys.Enter. Ctrl+Enter without Shift goes through the button's click,
        ' while the inner HTextBox's own KeyDown handler also sees the key.
        If e.Shift = False And e.Control = True And e.KeyCode = 13 Then
            Me.Button.PerformClick()
        Else
            If e.Shift = False Then
                If e.KeyCode = Keys.Enter Then
                    ' Padding happens before focus moves, so OnOk handlers see the padded text.
                    ' Shift+Enter moves back without padding or raising OnOk.
                    SetPadLeft()
                    HControls.SelectNextControl(Me, True)
                    RaiseEvent OnOk(sender, e)
                End If
            Else
                '逆移動
                If e.Shift = True Then
                    If e.KeyCode = Keys.Enter Then
                        HControls.SelectNextControl(Me, False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
        RaiseEvent TextBoxKeyPress(sender, e)
    End Sub
    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyUp
        RaiseEvent TextBoxKeyUp(sender, e)
    End Sub
    Private Sub TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Leave
        RaiseEvent TextBoxLeave(sender, e)
    End Sub
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextChanged
        RaiseEvent TextBoxChanged(sender, e)
    End Sub

    Private Sub SetPadLeft()

        ' Padding needs PadLeft on, a byte limit set, and text that is not blank after trimming,
        ' so an empty box stays empty. String.PadLeft counts characters: with a limit of 5 and
        ' '0', "42" becomes "00042", and text already 5 or more characters long is unchanged.
        If Me.PadLeft = True And Me.TextBox.MaxByteLength <> -1 And Trim(Me.TextBox.Text) <> "" Then
            Me.TextBox.Text = Me.TextBox.Text.PadLeft(Me.TextBox.MaxByteLength, Me.PadLeftChar)
        End If
    End Sub

End Class
