' Implements an owner-drawn function-key button that shows a title in the top-left corner and a
' caption (Text or TextShift, picked by TextType) near the bottom-right. The mouse handlers swap
' the image in _Image for the down, hover or saved normal image and record MouseStatus, then
' Invalidate. OnPaint reads both to draw either that image or a bevel painted by DrawButton. A
' blank caption selects the greyed look whatever the control's Enabled value. PerformClick lets
' the button act as an IButtonControl, for example as a form's accept button.
Imports System.ComponentModel
Imports Jaltazo.Drawing.HDrawing
Imports System.Drawing.Drawing2D

Namespace Controls
<DefaultEvent("Click"), _
    System.Drawing.ToolboxBitmap(GetType(Jaltazo.HString), "HFunctionKeyButton.bmp")> _
Partial Public Class HFunctionKeyButton
    Implements IButtonControl

#Region " Private "
    ''' <summary>
    ''' Declared as Integer but holds MouseStatusType values; only Normal, Down and Hover are ever
    ''' stored here, while Disable is passed straight to DrawButton by OnPaint.
    ''' </summary>
    Private MouseStatus As Integer = MouseStatusType.Normal
    Private Enum MouseStatusType
        Normal = 0
        Down
        Hover
        Disable
    End Enum
#End Region
#Region " Propertys "
    Private _Image As Image
    Private _ImageDown As Image
    Private _ImageHover As Image
    Private _ImageDisabled As Image
    ''' <summary>
    ''' Keeps the image last given through the Image property, because the mouse handlers overwrite
    ''' _Image and need this copy to restore the normal picture on MouseUp and MouseLeave.
    ''' </summary>
    Private _ImageDraw As Image
    Private _TextType As TextTypes = TextTypes.Normal
    Private _Title As String
    Private _TextShift As String
    Enum TextTypes
        Normal
        Shift
    End Enum
    Private _HoverForeColor As Color = Color.LightGoldenrodYellow
#End Region

#Region " Construcutor or Destructor "
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' This is the same colour as the _HoverForeColor default, so hovering changes the caption
        ' colour only after HoverForeColor or ForeColor is changed.
        Me.ForeColor = Color.LightGoldenrodYellow
        ' A new button starts with an empty caption, so OnPaint draws it greyed until Text or
        ' TextShift is set.
        MyBase.Text = ""
    End Sub
#End Region

#Region " Public Properties "
    Public Overrides Property Text() As String

        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Invalidate makes the new caption appear, since OnPaint reads Text on every repaint.
            MyBase.Text = Value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' The getter returns _Image, which the mouse handlers replace, so while the pointer hovers or
    ''' presses it returns the hover or down image, or Nothing if none was set.
    ''' </summary>
    Overloads Property Image() As Image

        Get
            Return _Image
        End Get
        Set(ByVal Value As Image)
            _Image = Value
            _ImageDraw = _Image
            Me.Invalidate()
        End Set
    End Property
    Public Property ImageDown() As Image
        Get
            Return _ImageDown
        End Get
        Set(ByVal Value As Image)
            _ImageDown = Value
            Me.Invalidate()
        End Set
    End Property
    Public Property ImageHover() As Image
        Get
            Return _ImageHover
        End Get
        Set(ByVal Value As Image)
            _ImageHover = Value
            Me.Invalidate()
        End Set
    End Property
    Public Property ImageDisabled() As Image
        Get
            Return _ImageDisabled
        End Get
        Set(ByVal Value As Image)
            _ImageDisabled = Value
            Me.Invalidate()
        End Set
    End Property
    Public Property HoverForeColor() As Color
        Get
            Return _HoverForeColor
        End Get
        Set(ByVal Value As Color)
            ' No Invalidate here, so a new colour shows only at the next repaint, such as the next
            ' MouseEnter.
            _HoverForeColor = Value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
            Me.Invalidate()
        End Set
    End Property
    Public Property TextShift() As String
        Get
            Return _TextShift
        End Get
        Set(ByVal Value As String)
            _TextShift = Value
            Me.Invalidate()
        End Set
    End Property
    Public Property TextType() As TextTypes
        Get
            Return _TextType
        End Get
        Set(ByVal Value As TextTypes)
            _TextType = Value
            Me.Invalidate()
        End Set
    End Property
#End Region
#Region " Public Functions "
    ''' <summary>
    ''' Reports whether a caption would be shown, judged by the live Shift key state rather than
    ''' TextType, which is what OnPaint uses. With Shift held and TextShift "  ", the trimmed string
    ''' is empty and the result is False.
    ''' </summary>
    Public Function GetEnabled() As Boolean
        Dim ts As String = ""
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            ts = TextShift
        Else
            ts = Text
        End If
        Dim result As Boolean = True
        If Trim(ts) <> "" Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function
#End Region
#Region " Private Functions "
    ''' <summary>
    ''' Repaints on any key press and release while focused, for example when Shift changes.
    ''' </summary>
    Private Sub FunctionKeyButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Me.Invalidate()
    End Sub

    Private Sub FunctionKeyButton_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Me.Invalidate()
    End Sub

    Private Sub FunctionKeyButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' If ImageDown is Nothing, _Image becomes Nothing and OnPaint switches to the drawn bevel
        ' for as long as the button is held.
        _Image = _ImageDown
        MouseStatus = MouseStatusType.Down
        Me.Invalidate()
    End Sub

    Private Sub FunctionKeyButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        _Image = _ImageDraw
        MouseStatus = MouseStatusType.Normal
        Me.Invalidate()
    End Sub

    Private Sub FunctionKeyButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The same applies to ImageHover: with none set, hovering falls back to the drawn hover
        ' face even when a normal image exists.
        _Image = _ImageHover
        MouseStatus = MouseStatusType.Hover
        Me.Invalidate()
    End Sub
    Private Sub Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        _Image = _ImageDraw
        MouseStatus = MouseStatusType.Normal
        Me.Invalidate()
    End Sub

#End Region

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim shadowColor As Color
        Dim textColor As Color

        Dim ts As String = ""
        ' Only TextType picks between the two captions here; the Shift key itself is not read
        ' while painting.
        If TextType = TextTypes.Normal Then
            ts = Text
        Else
            ts = TextShift
        End If
        Dim hasCaption As Boolean = True
        If Trim(ts) <> "" Then
            hasCaption = True
        Else
            hasCaption = False
        End If
        If _Image IsNot Nothing Then
            If hasCaption Then
                If MouseStatus = MouseStatusType.Down Then
                    ' Clears the whole client area before drawing the image offset by (2, 2), so
                    ' the pressed image looks pushed in and leaves a white strip at the top and
                    ' left.
                    e.Graphics.FillRectangle(Brushes.White, 0, 0, Me.Width, Me.Height)
                    e.Graphics.DrawImage(_Image, 2, 2, Me.Width, Me.Height)
                Else
                    e.Graphics.DrawImage(_Image, 0, 0, Me.Width, Me.Height)
                End If
            Else
                ' Without ImageDisabled the normal image is drawn.
                e.Graphics.DrawImage(If(_ImageDisabled, _Image), 0, 0, Me.Width, Me.Height)
            End If
        Else
            If hasCaption Then
                If MouseStatus = MouseStatusType.Down Then
                    DrawButton(e, MouseStatusType.Down)
                ElseIf MouseStatus = MouseStatusType.Hover Then
                    DrawButton(e, MouseStatusType.Hover)
                Else
                    DrawButton(e, MouseStatusType.Normal)
                End If
            Else
                DrawButton(e, MouseStatusType.Disable)
            End If

        End If
        Dim PointTitle As Point
        Dim PointShift As Point
        ' Title is measured but the size is not used; only the caption's size positions it.
        Dim sizeTitle As SizeF = e.Graphics.MeasureString(Title, Me.Font)
        Dim sizeText As SizeF = e.Graphics.MeasureString(ts, Me.Font)
        PointTitle = New Point

        PointShift = New Point
        PointTitle.X = 4
        PointTitle.Y = 2

        ' Right-aligns the caption with a 10-pixel margin and 2 pixels above the bottom edge. For
        ' a 80x40 button and a caption measuring 30x14, the point becomes (40, 24), rounded to
        ' whole pixels.
        PointShift.X = Me.ClientRectangle.Width - sizeText.Width - 10
        PointShift.Y = Me.ClientRectangle.Height - sizeText.Height - 2
        If hasCaption Then
            ' The 2-pixel shift matches the offset of the pressed image and of DrawButton's
            ' pressed face, so the text moves with the surface.
            If MouseStatus = MouseStatusType.Down Then
                PointTitle.X += 2
                PointTitle.Y += 2
                PointShift.X += 2
                PointShift.Y += 2
            End If
        End If
        If hasCaption Then
            If MouseStatus = MouseStatusType.Hover Then
                textColor = HoverForeColor
            Else
                textColor = ForeColor
            End If
            shadowColor = Color.Black
        Else
            ' A blank caption always paints in dark grey, even while hovered or pressed.
            textColor = Color.DarkGray
            shadowColor = Color.Black
        End If
        Using ShadowBrush As New SolidBrush(shadowColor), TextBrush As New SolidBrush(textColor)
            ' Each string is drawn twice: the black copy 2 pixels down and right first, then the
            ' coloured copy over it, giving a drop shadow.
            e.Graphics.DrawString(Title, Me.Font, ShadowBrush, PointTitle.X + 2, PointTitle.Y + 2)
            e.Graphics.DrawString(Title, Me.Font, TextBrush, PointTitle.X, PointTitle.Y)
            e.Graphics.DrawString(ts, Me.Font, ShadowBrush, PointShift.X + 2, PointShift.Y + 2)
            e.Graphics.DrawString(ts, Me.Font, TextBrush, PointShift.X, PointShift.Y)
        End Using

    End Sub

    ''' <summary>
    ''' Paints the button face for the given state, then a three-pixel bevel with light lines on the
    ''' left and top and dark lines on the right and bottom. The SmoothingMode set here stays on
    ''' e.Graphics, so it also affects the text OnPaint draws afterwards.
    ''' </summary>
    Private Sub DrawButton(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal Type As MouseStatusType)
        Dim lightpen As New Pen(Color.LightGray, 1)
        Dim darkpen As New Pen(Color.DarkGray, 1)

        ' The white background shows through around the face and bevel, which are inset by a few
        ' pixels.
        e.Graphics.FillRectangle(Brushes.White, 0, 0, Me.Width, Me.Height)

        Select Case Type
            Case MouseStatusType.Hover
                Dim front As New Rectangle(3, 3, Me.Width - 5, Me.Height - 5)
                ' The hover face is filled by the HDrawing gradient helper, with white and light
                ' salmon as the colours.
                FillRectanglePathGradient(e.Graphics, front, Color.White, Color.LightSalmon, Color.LightSalmon, Color.LightSalmon, Color.LightSalmon)
            Case MouseStatusType.Disable
                e.Graphics.FillRectangle(Brushes.LightGray, 3, 3, Me.Width - 5, Me.Height - 5)
            Case MouseStatusType.Down
                ' The pressed face starts at (5, 5) instead of (3, 3), moving it 2 pixels down and
                ' right like the pressed text.
                e.Graphics.FillRectangle(Brushes.Salmon, 5, 5, Me.Width - 3, Me.Height - 3)
            Case Else
                e.Graphics.FillRectangle(Brushes.LightSalmon, 3, 3, Me.Width - 5, Me.Height - 5)
        End Select

        e.Graphics.SmoothingMode = SmoothingMode.HighQuality

        If Type = MouseStatusType.Down Then

            ' In the pressed state every bevel line is moved 2 pixels right and down compared with
            ' the raised bevel below, following the face.
            e.Graphics.DrawLine(lightpen, 3, 5, 3, Me.Height - 3)
            e.Graphics.DrawLine(lightpen, 4, 4, 4, Me.Height - 2)
            e.Graphics.DrawLine(lightpen, 5, 3, 5, Me.Height - 1)

            e.Graphics.DrawLine(lightpen, 5, 3, Me.Width - 5, 3)
            e.Graphics.DrawLine(lightpen, 4, 4, Me.Width - 4, 4)
            e.Graphics.DrawLine(lightpen, 3, 5, Me.Width - 3, 5)
            e.Graphics.DrawLine(darkpen, Me.Width - 1, 5, Me.Width - 1, Me.Height - 3)
            e.Graphics.DrawLine(darkpen, Me.Width - 2, 4, Me.Width - 2, Me.Height - 2)
            e.Graphics.DrawLine(darkpen, Me.Width - 3, 3, Me.Width - 3, Me.Height - 1)
            e.Graphics.DrawLine(darkpen, 5, Me.Height - 1, Me.Width - 3, Me.Height - 1)
            e.Graphics.DrawLine(darkpen, 4, Me.Height - 2, Me.Width - 2, Me.Height - 2)
            e.Graphics.DrawLine(darkpen, 3, Me.Height - 3, Me.Width - 1, Me.Height - 3)

        Else

            e.Graphics.DrawLine(lightpen, 1, 3, 1, Me.Height - 5)
            e.Graphics.DrawLine(lightpen, 2, 2, 2, Me.Height - 4)
            e.Graphics.DrawLine(lightpen, 3, 1, 3, Me.Height - 3)

            e.Graphics.DrawLine(lightpen, 3, 1, Me.Width - 3, 1)
            e.Graphics.DrawLine(lightpen, 2, 2, Me.Width - 2, 2)
            e.Graphics.DrawLine(lightpen, 1, 3, Me.Width - 1, 3)
            e.Graphics.DrawLine(darkpen, Me.Width - 3, 3, Me.Width - 3, Me.Height - 5)
            e.Graphics.DrawLine(darkpen, Me.Width - 4, 2, Me.Width - 4, Me.Height - 4)
            e.Graphics.DrawLine(darkpen, Me.Width - 5, 1, Me.Width - 5, Me.Height - 3)

            e.Graphics.DrawLine(darkpen, 3, Me.Height - 3, Me.Width - 5, Me.Height - 3)
            e.Graphics.DrawLine(darkpen, 2, Me.Height - 4, Me.Width - 4, Me.Height - 4)
            e.Graphics.DrawLine(darkpen, 1, Me.Height - 5, Me.Width - 3, Me.Height - 5)
        End If
        ' The pens are created on each paint, so they are released here once the bevel is done.
        lightpen.Dispose()
        darkpen.Dispose()

    End Sub


#Region "Implements"
    Public Shadows Property DialogResult() As System.Windows.Forms.DialogResult Implements System.Windows.Forms.IButtonControl.DialogResult
        Get

        End Get
        Set(ByVal Value As System.Windows.Forms.DialogResult)

        End Set
    End Property

    Public Sub NotifyDefault(ByVal value As Boolean) Implements System.Windows.Forms.IButtonControl.NotifyDefault

    End Sub

    'Sub PerformClick: Generates a click event for a control.
    Public Sub PerformClick() Implements System.Windows.Forms.IButtonControl.PerformClick
        ' CanSelect is False for a hidden or disabled control, so such a button raises no Click.
        If CanSelect Then
            Me.Invalidate()
            Me.OnClick(EventArgs.Empty)
        End If
    End Sub
#End Region

    Private Sub FunctionKeyButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        ' Repaints when Enabled changes, although OnPaint chooses its greyed look from the caption
        ' text alone.
        Me.Invalidate()
    End Sub
End Class
End Namespace
