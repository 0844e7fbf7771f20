Option Strict On
Option Explicit On

''' <summary>
''' Two HTextBox side by side, TextBox1 (main) and TextBox2 (sub). The control takes the height of
''' TextBox1 and the width of the boxes that are visible.
''' </summary>
Public Class HTextBoxMainSub
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Public fields, so a caller sets either box's width, visibility or text directly, and the
    ''' layout follows through the SizeChanged and VisibleChanged handlers below.
    ''' </summary>
    Public WithEvents TextBox1 As New HTextBox
    Public WithEvents TextBox2 As New HTextBox

    Public Event TextBox1Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBox1KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event TextBox1KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBox1Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox1TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBox2KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event TextBox2KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextBox2Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TextBox2VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised after the layout is redone for a size change of either box. Unlike the other events,
    ''' its sender is this control, not the box.
    ''' </summary>
    Public Event TextBoxSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The widths are set before AutoResize, so the first layout uses them. With TextBox2 visible,
    ''' the control starts 40 + 75 = 115 wide, with TextBox2 at Left 40, and as tall as TextBox1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        TextBox1.Width = 40
        TextBox2.Width = 75
        Me.Controls.Add(TextBox1)
        Me.Controls.Add(TextBox2)
        AutoResize()
    End Sub

    ''' <summary>
    ''' Only TextBox2's text has a property here. This control's own Text belongs to the UserControl
    ''' and is not tied to TextBox1, whose text is read through the field.
    ''' </summary>
    Public Property Text2() As String
        Get
            Return TextBox2.Text
        End Get
        Set(ByVal Value As String)
            TextBox2.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' TextBox1 stays at the left edge and TextBox2 is moved to its right edge. The height follows
    ''' TextBox1 only, so a taller TextBox2 is cut off. Widths 40 and 75 give 115, or 40 with
    ''' TextBox2 hidden.
    ''' </summary>
    Private Sub AutoResize()
        TextBox2.Left = TextBox1.Width
        Dim w As Integer = TextBox1.Width
        ' Visible reads false while this control or a parent is hidden, so a layout run then
        ' leaves out TextBox2. TextBox2's VisibleChanged, which WinForms also raises when the
        ' parent is shown again, restores the width.
        If TextBox2.Visible Then w += TextBox2.Width
        Me.Size = New Size(w, TextBox1.Height)
    End Sub

    ''' <summary>
    ''' Changing either box's size at run time moves TextBox2 and resizes this control before the
    ''' event goes out, so handlers of TextBoxSizeChanged see the new layout.
    ''' </summary>
    Private Sub TextBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.SizeChanged, TextBox2.SizeChanged
        AutoResize()
        RaiseEvent TextBoxSizeChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The layout is redone first, so a handler of TextBox2VisibleChanged already sees the control
    ''' at its new width.
    ''' </summary>
    Private Sub TextBox2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.VisibleChanged
        AutoResize()
        RaiseEvent TextBox2VisibleChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Each box event is raised again under a name carrying the box's number, with the box as
    ''' sender and the same arguments object, so a handler that sets e.Handled in a key event acts
    ''' on the box itself.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        RaiseEvent TextBox1Click(sender, e)
    End Sub
    Private Sub TextBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        RaiseEvent TextBox1DoubleClick(sender, e)
    End Sub
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
        RaiseEvent TextBox1Enter(sender, e)
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        RaiseEvent TextBox1KeyDown(sender, e)
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        RaiseEvent TextBox1KeyPress(sender, e)
    End Sub
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent TextBox1KeyUp(sender, e)
    End Sub
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        RaiseEvent TextBox1Leave(sender, e)
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent TextBox1TextChanged(sender, e)
    End Sub
    Private Sub TextBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Click
        RaiseEvent TextBox2Click(sender, e)
    End Sub
    Private Sub TextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.DoubleClick
        RaiseEvent TextBox2DoubleClick(sender, e)
    End Sub
    Private Sub TextBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Enter
        RaiseEvent TextBox2Enter(sender, e)
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        RaiseEvent TextBox2KeyDown(sender, e)
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        RaiseEvent TextBox2KeyPress(sender, e)
    End Sub
    Private Sub TextBox2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyUp
        RaiseEvent TextBox2KeyUp(sender, e)
    End Sub
    Private Sub TextBox2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
        RaiseEvent TextBox2Leave(sender, e)
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        RaiseEvent TextBox2TextChanged(sender, e)
    End Sub

End Class
