Imports System.Drawing.Drawing2D


''' <summary>
''' A tab control that draws its own tab headers so the tab strip shows the parent's background.
''' Each header is filled with the parent's BackgroundImage as a texture, or with its BackColor when
''' there is no image. The tab text is then drawn centered in black. When the last tab is drawn, the
''' empty strip to its right is filled the same way. When the parent's background image changes, it
''' is copied to this control and to every tab page. Drawing reads Parent, so the control must
''' already be placed in a container.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(HControls), "HTabControl.bmp")> Public Class HTabControl

    Private myTabRect As Rectangle


    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.DrawMode = TabDrawMode.OwnerDrawFixed
        ' Lets the control take a transparent BackColor.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim sf As New StringFormat()
        Dim br As Brush = New SolidBrush(Color.Black)
        Dim g As Graphics
        ' A TextureBrush cannot be built from Nothing, so a parent without a BackgroundImage gives
        ' its BackColor.
        Dim img As Image = Parent.BackgroundImage
        Dim ShadowBrush As Brush
        Dim BackBrush As Brush = If(img Is Nothing, CType(New SolidBrush(Parent.BackColor), Brush), New TextureBrush(img))

        'CreateGraphics を使ってはいけない
        g = e.Graphics

        Dim rect As Rectangle
        If e.State = DrawItemState.Selected Then
            ShadowBrush = BackBrush
            g.FillRectangle(ShadowBrush, GetTabRect(e.Index))
        Else
            ShadowBrush = BackBrush
            g.FillRectangle(ShadowBrush, GetTabRect(e.Index))
        End If

        '最後の TabPage を構成する。
        If e.Index = TabCount - 1 Then
            ' The area to the right of the last header belongs to no tab's bounds, so it is filled
            ' here. A last header ending at x=150 in a 400-wide control leaves a 250-wide strip.
            rect = GetTabRect(e.Index)
            ' From here on g is a Graphics made from the window handle, not e.Graphics. The strip
            ' fill below uses it, while the text is still drawn through e.Graphics.
            g = Graphics.FromHwnd(Me.Handle)

            g.FillRectangle(BackBrush, rect.Right, rect.Top, Me.Width - rect.Right, rect.Height)

        End If


        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center


        ' The text is centered in the tab bounds moved 2 pixels down, with the height unchanged.
        Dim buffer As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height)

        e.Graphics.DrawString(TabPages.Item(e.Index).Text, e.Font, br, buffer, sf)

        '不要となった Graphics (ハンドルから作ったもの) を後始末する。
        If g IsNot e.Graphics Then g.Dispose()
        sf.Dispose()
        br.Dispose()
        BackBrush.Dispose()

    End Sub

    ''' 背景画像の変更
    Protected Overrides Sub OnParentBackgroundImageChanged(ByVal e As EventArgs)

        ' The control and each page take the parent's image, so the pages match the background
        ' drawn behind the headers.
        Me.BackgroundImage = Parent.BackgroundImage
        Dim i As Integer
        For i = 0 To TabPages.Count - 1
            TabPages.Item(i).BackgroundImage = Parent.BackgroundImage
        Next i

    End Sub

End Class
