' Pairs a two-part text box (TextBox, exposing TextBox1 and TextBox2) with a button placed on its
' right, and keeps its own size matched to them. Every event from the inner boxes is re-raised
' under this control's own names, so hosts subscribe here rather than to the inner box. Enter
' moves focus from the first box to the second and then out of the control, optionally
' left-padding the text first. Ctrl+Enter, button clicks and double-clicks take the button path,
' which raises a cancellable ButtonClick and, unless it is cancelled, moves focus on and raises
' OnOk.
Option Strict On
Option Explicit On 

<System.Drawing.ToolboxBitmap(GetType(HControls), "HTextBoxButtonMainSub.bmp"), _
    System.ComponentModel.DefaultEvent("ButtonClick"), _
    System.ComponentModel.DefaultProperty("Text")> _
Partial Public Class HTextBoxButtonMainSub
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handlers may set Cancel on the arguments; when they do, focus stays where it is and OnOk is
    ''' not raised.
    ''' </summary>
    Public Event ButtonClick(ByVal sender As Object, ByVal e As HControls.HTextBoxButtonEventArgs)
    Public Event TextBox2Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised after focus has moved to the next control, either from the button path or from a
    ''' plain Enter in the second box.
    ''' </summary>
    Public Event OnOk(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2KeyUp(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' The key events are declared with EventArgs but are raised with the inner box's KeyEventArgs
    ''' or KeyPressEventArgs, so handlers can cast to read the key.
    ''' </summary>
    Public Event TextBox1KeyDown(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1KeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1KeyUp(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2KeyDown(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2KeyPress(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        MyBase.New()

        'UserControlにより生成されたコード
        InitializeComponent()

        'UserControl1 の初期化は InitializeComponent 呼び出しの後で行ってください。
        If Me.BackColor.Equals(SystemColors.Control) Then
            ' The style has to be enabled before Color.Transparent is assigned, because a Windows
            ' Forms control rejects a transparent back color without it.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
            Button.BackColor = Color.Transparent
        End If

        TextBox.TextBox1.InputType = HControls.InputTypes.Off
        TextBox.TextBox2.InputType = HControls.InputTypes.Off
    End Sub

    ''' <summary>
    ''' When on, Enter left-pads non-blank text up to the box's MaxByteLength; for example, "42"
    ''' with a limit of 5 and the default '0' becomes "00042".
    ''' </summary>
    Public Property PadLeft() As Boolean = False

    Public Property PadLeftChar() As Char = "0"c

    Private Sub TextBox2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2VisibleChanged
        AutoResize()
    End Sub

    Private Sub HTextBoxButtonMainSub_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        AutoResize()
    End Sub

    Private Sub TextBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBoxSizeChanged
        AutoResize()
    End Sub

    ''' <summary>
    ''' Height follows the text box, the button sits at x = text box width, and the total width is
    ''' the sum; for example, a 120-wide box and a 24-wide button give Button.Left 120 and width
    ''' 144. Each Size assignment raises Resize, which calls back in here, so the inequality checks
    ''' let that nested call finish without changing anything.
    ''' </summary>
    Public Sub AutoResize()
        If Me.Size.Height <> TextBox.Height Then
            Me.Size = New Size(Me.Size.Width, TextBox.Height)
        End If
        Button.Left = TextBox.Width
        Dim w As Integer = TextBox.Width + Button.Width
        If Me.Size.Width <> w Then
            Me.Size = New Size(w, Me.Size.Height)
        End If
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button.Click
        PerformButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' The sender is passed through, so ButtonClick reports the button or text box that started it;
    ''' a new arguments object per call keeps one run's Cancel from carrying over to the next.
    ''' </summary>
    Private Sub PerformButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ev As New HControls.HTextBoxButtonEventArgs
        RaiseEvent ButtonClick(sender, ev)
        If ev.Cancel = False Then
            HControls.SelectNextControl(Me, True)
            RaiseEvent OnOk(sender, e)
        End If
    End Sub

    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox1Click
        RaiseEvent TextBox1Click(sender, e)
    End Sub

    Private Sub TextBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox1DoubleClick
        RaiseEvent TextBox1DoubleClick(sender, e)
        ' A double-click raises the box's own event first and then runs the same path as a button
        ' click.
        PerformButtonClick(sender, e)
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox1Enter
        RaiseEvent TextBox1Enter(sender, e)
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.TextBox1KeyDown
        RaiseEvent TextBox1KeyDown(sender, e)
        ' A Ctrl+Shift+Enter press skips this branch and falls into the Shift branch below.
        ' DoEvents lets the focus change and its Leave/Enter events be processed before the click
        ' runs.
        If e.Shift = False And e.Control = True And e.KeyCode = System.Windows.Forms.Keys.Enter Then
            TextBox.TextBox2.Focus()
            Application.DoEvents()
            Button.PerformClick()
        ElseIf e.Shift = False Then
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                SetPadLeft1()
                TextBox.TextBox2.Focus()
            End If
        ElseIf e.Shift = True Then
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' A Shift+Enter in the first box leaves the control backwards.
                HControls.SelectNextControl(Me, False)
            End If
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.TextBox1KeyPress
        RaiseEvent TextBox1KeyPress(sender, e)
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.TextBox1KeyUp
        RaiseEvent TextBox1KeyUp(sender, e)
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox1Leave
        RaiseEvent TextBox1Leave(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox1TextChanged
        RaiseEvent TextBox1Changed(sender, e)
    End Sub

    Private Sub TextBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2Click
        RaiseEvent TextBox2Click(sender, e)
    End Sub

    Private Sub TextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2DoubleClick
        RaiseEvent TextBox2DoubleClick(sender, e)
        PerformButtonClick(sender, e)
    End Sub

    Private Sub TextBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2Enter
        RaiseEvent TextBox2Enter(sender, e)
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.TextBox2KeyDown
        RaiseEvent TextBox2KeyDown(sender, e)
        ' Here Ctrl+Enter clicks straight away without moving focus first.
        If e.Shift = False And e.Control = True And e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Button.PerformClick()
        ElseIf e.Shift = False Then
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' A plain Enter pads both boxes and moves on, then raises OnOk directly, so
                ' ButtonClick is not raised and cannot cancel this path.
                SetPadLeftAll()
                Button.Focus()
                Application.DoEvents()
                HControls.SelectNextControl(Me, True)
                RaiseEvent OnOk(sender, e)
            End If
        ElseIf e.Shift = True Then
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' A Shift+Enter steps back to the first box instead of leaving the control.
                TextBox.TextBox1.Focus()
            End If
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.TextBox2KeyPress
        RaiseEvent TextBox2KeyPress(sender, e)
    End Sub

    Private Sub TextBox2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.TextBox2KeyUp
        RaiseEvent TextBox2KeyUp(sender, e)
    End Sub

    Private Sub TextBox2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2Leave
        RaiseEvent TextBox2Leave(sender, e)
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextBox2TextChanged
        RaiseEvent TextBox2Changed(sender, e)
    End Sub

    Private Sub SetPadLeft1()
        ' A MaxByteLength of -1 or blank text leaves the box unchanged. String.PadLeft counts
        ' characters, and text already at or over the length is not changed.
        If PadLeft = True And TextBox.TextBox1.MaxByteLength <> -1 And Trim(TextBox.TextBox1.Text) <> "" Then
            TextBox.TextBox1.Text = TextBox.TextBox1.Text.PadLeft(TextBox.TextBox1.MaxByteLength, PadLeftChar)
        End If
    End Sub

    Private Sub SetPadLeftAll()
        If PadLeft = True And TextBox.TextBox1.MaxByteLength <> -1 And Trim(TextBox.TextBox1.Text) <> "" Then
            TextBox.TextBox1.Text = TextBox.TextBox1.Text.PadLeft(TextBox.TextBox1.MaxByteLength, PadLeftChar)
        End If
        ' Each box is checked on its own, so one can be padded while the other is skipped.
        If PadLeft = True And TextBox.TextBox2.MaxByteLength <> -1 And Trim(TextBox.TextBox2.Text) <> "" Then
            TextBox.TextBox2.Text = TextBox.TextBox2.Text.PadLeft(TextBox.TextBox2.MaxByteLength, PadLeftChar)
        End If
    End Sub

End Class
