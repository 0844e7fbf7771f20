' An owner-drawn button that implements IButtonControl and changes its look with the mouse. The
' mouse handlers set MouseStatus, swap _Image between the normal, down and hover images, and then
' call Invalidate. OnPaint draws either the current image or, when there is none, a frame from
' DrawButton, and then draws the text with a shadow. _ImageDraw keeps the normal image so it can
' be restored when the mouse is released or leaves. Every property setter and state change ends
' with Invalidate because all drawing happens in OnPaint.
Imports System.ComponentModel


<DefaultProperty("Text"), System.Drawing.ToolboxBitmapAttribute(GetType(HControls), "HHoverButton.bmp"), DefaultEvent("Click")> Public Class HHoverButton
    Implements System.Windows.Forms.IButtonControl

#Region " プライベートメンバー/プロパティ "

    ''' <summary>
    ''' The current mouse state. OnPaint reads it to choose the image offset, the frame style and
    ''' the text color. Only Normal, Down and Hover are ever stored here; the disabled look follows
    ''' Enabled instead.
    ''' </summary>
    Private MouseStatus As Integer = MouseStatusType.Normal

#End Region

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.ForeColor = Color.LightGoldenrodYellow
    End Sub

#Region " パブリックプロパティ(オーバーライド) "

    Overrides Property [Text]() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            ' The text is drawn by OnPaint, so a repaint is needed for a new value to appear.
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " パブリックプロパティ "

    Public Property [Image]() As Image
        Get
            ' This returns _Image, which holds the down or hover image while the mouse is pressed
            ' or over the button.
            Return _Image
        End Get
        Set(ByVal Value As Image)
            _Image = Value

            ' The normal image is kept separately so MouseUp and MouseLeave can put it back after
            ' _Image has been swapped.
            _ImageDraw = _Image

            Me.Invalidate()
        End Set
    End Property
    Private _Image As Image
    Private _ImageDraw As Image

    Public Property [ImageDown]() As Image
        Get
            Return _ImageDown
        End Get
        Set(ByVal Value As Image)
            ' ImageDown only reaches _Image on the next MouseDown, so a change made during a press
            ' appears on the following press.
            _ImageDown = Value

            Me.Invalidate()
        End Set
    End Property
    Private _ImageDown As Image

    Public Property [ImageHover]() As Image
        Get
            Return _ImageHover
        End Get
        Set(ByVal Value As Image)

            ' Copied into _Image only on MouseEnter, so a change shows the next time the mouse
            ' enters.
            _ImageHover = Value

            Me.Invalidate()
        End Set
    End Property
    Private _ImageHover As Image

    Public Property [ImageDisabled]() As Image
        Get
            Return _ImageDisabled
        End Get
        Set(ByVal Value As Image)

            _ImageDisabled = Value

            Me.Invalidate()
        End Set
    End Property
    Private _ImageDisabled As Image

    Public Property HoverForeColor() As Color
        Get
            Return _HoverForeColor
        End Get
        Set(ByVal Value As Color)
            ' There is no Invalidate here; the new color appears on the next repaint, for example
            ' when the mouse enters.
            _HoverForeColor = Value
        End Set
    End Property
    ''' <summary>
    ''' This matches the ForeColor the constructor sets, so hover text looks unchanged until either
    ''' color is changed.
    ''' </summary>
    Private _HoverForeColor As Color = Color.LightGoldenrodYellow

#End Region

#Region " オーバーライド "

    ''' <summary>キーイベント関連</summary>
    Private Sub HoverButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key events only repaint; they change neither MouseStatus nor the image.
        Me.Invalidate()
    End Sub
    Private Sub HoverButton_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Me.Invalidate()
    End Sub

    ''' <summary>マウスイベント関連</summary>
    Private Sub HoverButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' If ImageDown is Nothing, _Image becomes Nothing and OnPaint draws the pressed frame
        ' instead, even when a normal Image is set.
        _Image = _ImageDown
        MouseStatus = MouseStatusType.Down
        Me.Invalidate()

    End Sub
    Private Sub HoverButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        ' Restores the normal image kept by the Image setter.
        _Image = _ImageDraw
        MouseStatus = MouseStatusType.Normal
        Me.Invalidate()

    End Sub
    Private Sub HoverButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        ' Without a hover image, _Image becomes Nothing and the drawn hover frame is shown
        ' instead.
        _Image = _ImageHover
        MouseStatus = MouseStatusType.Hover
        Me.Invalidate()

    End Sub
    Private Sub Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

        ' Leaving resets the state to Normal even while a mouse button is still held down.
        _Image = _ImageDraw
        MouseStatus = MouseStatusType.Normal
        Me.Invalidate()


    End Sub

    ''' <summary>コントロールを描く</summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim DrawString As String = Me.Text
        Dim pntPointer As Point
        Dim sizFontSize As SizeF
        sizFontSize = e.Graphics.MeasureString(DrawString, Me.Font)

        ' An image is stretched to the full control size. When pressed, it is shifted 2 pixels
        ' right and down over a white fill, so its right and bottom edges are cut off.
        If Not _Image Is Nothing Then

            If Me.Enabled = True Then

                If MouseStatus = MouseStatusType.Down Then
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

            ' Without an image, DrawButton draws the state. Disable is passed only from here and
            ' is decided by Enabled.
            If Me.Enabled = True Then

                If MouseStatus = MouseStatusType.Down Then
                    '押されていれば
                    DrawButton(e, MouseStatusType.Down)

                ElseIf MouseStatus = MouseStatusType.Hover Then
                    '乗っていれば
                    DrawButton(e, MouseStatusType.Hover)

                Else
                    DrawButton(e, MouseStatusType.Normal)

                End If
            Else
                DrawButton(e, MouseStatusType.Disable)
            End If

        End If

        ' The text starts at (4, 2). While the button is pressed it moves 2 pixels with the image
        ' or frame, to (6, 4).
        pntPointer = New Point
        pntPointer.X = 4
        pntPointer.Y = 2

        If Me.Enabled = True Then
            If MouseStatus = MouseStatusType.Down Then
                pntPointer.X = pntPointer.X + 2
                pntPointer.Y = pntPointer.Y + 2
            End If
        End If


        Dim DrawStringForeColor As Color
        Dim DrawStringBackColor As Color
        If Me.Enabled = True Then
            ' Hover uses HoverForeColor. Disabled text is always dark gray, whatever ForeColor is.
            If MouseStatus = MouseStatusType.Hover Then
                DrawStringForeColor = Me.HoverForeColor
            Else
                DrawStringForeColor = Me.ForeColor
            End If
            DrawStringBackColor = Color.Black
        Else
            DrawStringForeColor = Color.DarkGray
            DrawStringBackColor = Color.Black

        End If
        ' The black copy is drawn first, 2 pixels right and down, and the colored text goes over
        ' it as a drop shadow. Normal text at (4, 2) has its shadow at (6, 4).
        Using BackBrush As New SolidBrush(DrawStringBackColor), ForeBrush As New SolidBrush(DrawStringForeColor)
            e.Graphics.DrawString(DrawString, Me.Font, BackBrush, pntPointer.X + 2, pntPointer.Y + 2)
            e.Graphics.DrawString(DrawString, Me.Font, ForeBrush, pntPointer.X, pntPointer.Y)
        End Using


    End Sub

    ''' <summary>
    ''' Only Normal, Down and Hover are stored in MouseStatus; Disable is used only as a DrawButton
    ''' argument.
    ''' </summary>
    Private Enum MouseStatusType
        Normal
        Down
        Hover
        Disable
    End Enum

    ''' <summary>DrawButton</summary>
    Private Sub DrawButton(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal Type As MouseStatusType)

        ' Both pens are disposed at the end of the method.
        Dim pPenForeColor As Pen = New Pen(Color.LightGray, 1)
        Dim pPenBackColor As Pen = New Pen(Color.DarkGray, 1)

        ' The white fill comes first, so the margin around the face and the gaps between the
        ' border lines stay white.
        e.Graphics.FillRectangle(Brushes.White, 0, 0, Me.Width, Me.Height)
        Dim rect As Rectangle
        Select Case Type
            Case MouseStatusType.Hover
                'FillColor
                rect = New Rectangle(3, 3, Me.Width - 5, Me.Height - 5)
                ' The hover face is painted by HDrawing.FillRectanglePathGradient with White and
                ' four LightSalmon colors instead of a flat fill.
                Jaltazo.Drawing.HDrawing.FillRectanglePathGradient(e.Graphics, rect, Color.White, Color.LightSalmon, Color.LightSalmon, Color.LightSalmon, Color.LightSalmon)

            Case MouseStatusType.Disable
                e.Graphics.FillRectangle(Brushes.LightGray, 3, 3, Me.Width - 5, Me.Height - 5)

            Case MouseStatusType.Down
                ' The pressed face starts 2 pixels further in, at (5, 5). Its size reaches past
                ' the right and bottom edges, where the drawing is clipped.
                e.Graphics.FillRectangle(Brushes.Salmon, 5, 5, Me.Width - 3, Me.Height - 3)

            Case Else
                e.Graphics.FillRectangle(Brushes.LightSalmon, 3, 3, Me.Width - 5, Me.Height - 5)

        End Select

        ' Antialiasing is turned on after the fills, so only the border lines are smoothed.
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

        ' The pressed frame is the normal frame moved 2 pixels right and down. Each side has three
        ' lines with stepped ends: light gray on the left and top, dark gray on the right and
        ' bottom, so the button looks sunken when pressed.
        If Type = MouseStatusType.Down Then
            '外枠描画(押下)
            e.Graphics.DrawLine(pPenForeColor, 3, 5, 3, Me.Height - 3)
            e.Graphics.DrawLine(pPenForeColor, 4, 4, 4, Me.Height - 2)
            e.Graphics.DrawLine(pPenForeColor, 5, 3, 5, Me.Height - 1)

            e.Graphics.DrawLine(pPenForeColor, 5, 3, Me.Width - 5, 3)
            e.Graphics.DrawLine(pPenForeColor, 4, 4, Me.Width - 4, 4)
            e.Graphics.DrawLine(pPenForeColor, 3, 5, Me.Width - 3, 5)

            e.Graphics.DrawLine(pPenBackColor, Me.Width - 1, 5, Me.Width - 1, Me.Height - 3)
            e.Graphics.DrawLine(pPenBackColor, Me.Width - 2, 4, Me.Width - 2, Me.Height - 2)
            e.Graphics.DrawLine(pPenBackColor, Me.Width - 3, 3, Me.Width - 3, Me.Height - 1)

            e.Graphics.DrawLine(pPenBackColor, 5, Me.Height - 1, Me.Width - 3, Me.Height - 1)
            e.Graphics.DrawLine(pPenBackColor, 4, Me.Height - 2, Me.Width - 2, Me.Height - 2)
            e.Graphics.DrawLine(pPenBackColor, 3, Me.Height - 3, Me.Width - 1, Me.Height - 3)

        Else
            '外枠描画
            e.Graphics.DrawLine(pPenForeColor, 1, 3, 1, Me.Height - 5)
            e.Graphics.DrawLine(pPenForeColor, 2, 2, 2, Me.Height - 4)
            e.Graphics.DrawLine(pPenForeColor, 3, 1, 3, Me.Height - 3)

            e.Graphics.DrawLine(pPenForeColor, 3, 1, Me.Width - 3, 1)
            e.Graphics.DrawLine(pPenForeColor, 2, 2, Me.Width - 2, 2)
            e.Graphics.DrawLine(pPenForeColor, 1, 3, Me.Width - 1, 3)

            e.Graphics.DrawLine(pPenBackColor, Me.Width - 3, 3, Me.Width - 3, Me.Height - 5)
            e.Graphics.DrawLine(pPenBackColor, Me.Width - 4, 2, Me.Width - 4, Me.Height - 4)
            e.Graphics.DrawLine(pPenBackColor, Me.Width - 5, 1, Me.Width - 5, Me.Height - 3)

            e.Graphics.DrawLine(pPenBackColor, 3, Me.Height - 3, Me.Width - 5, Me.Height - 3)
            e.Graphics.DrawLine(pPenBackColor, 2, Me.Height - 4, Me.Width - 4, Me.Height - 4)
            e.Graphics.DrawLine(pPenBackColor, 1, Me.Height - 5, Me.Width - 3, Me.Height - 5)

        End If
        pPenForeColor.Dispose()
        pPenBackColor.Dispose()

    End Sub

    ''' <summary>IButtonControl.DialogResult</summary>
    Public Property DialogResult() As System.Windows.Forms.DialogResult Implements System.Windows.Forms.IButtonControl.DialogResult
        Get

        End Get
        Set(ByVal Value As System.Windows.Forms.DialogResult)

        End Set
    End Property

    ''' <summary>IButtonControl.NotifyDefault</summary>
    Public Sub NotifyDefault(ByVal value As Boolean) Implements System.Windows.Forms.IButtonControl.NotifyDefault

    End Sub

#End Region

#Region " パブリックメソッド(オーバーライド) "

    ''' <summary>
    ''' Lets a form trigger the button, for example as its AcceptButton. It repaints and raises
    ''' Click only when CanSelect is true, so a disabled or hidden button does nothing.
    ''' </summary>
    Public Sub PerformClick() Implements System.Windows.Forms.IButtonControl.PerformClick

        If Me.CanSelect Then
            Me.Invalidate()
            Me.OnClick(EventArgs.Empty)
        End If

    End Sub

#End Region

#Region " プライベートメソッド "

    ''' <summary>
    ''' Repaints so OnPaint switches between the normal and the disabled look.
    ''' </summary>
    Private Sub HoverButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The image and border are stretched to the current size, so every resize needs a full
    ''' repaint.
    ''' </summary>
    Private Sub HHoverButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Invalidate()
    End Sub

#End Region

End Class
