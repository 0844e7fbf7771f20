' Paints rectangles with GDI+ gradient brushes. One blends a centre colour out to four corner
' colours on a Graphics the caller supplies. The other fills the whole visible area of an object's
' own Graphics with a two-colour linear blend. Each method creates its path, brush or Graphics,
' paints once and disposes them before returning.
Namespace Drawing
Public Class HDrawing
    Public Shared Function FillRectanglePathGradient(ByVal e As Graphics, ByVal rc As Rectangle, _
        ByVal centerColor As Color, _
        ByVal Color1 As Color, ByVal Color2 As Color, ByVal Color3 As Color, ByVal Color4 As Color) As Integer

        Dim path As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        path.AddRectangle(rc)
        Dim pathGradientBrush As System.Drawing.Drawing2D.PathGradientBrush = _
            New System.Drawing.Drawing2D.PathGradientBrush(path)
        pathGradientBrush.CenterColor = centerColor
        Dim colors As System.Drawing.Color() = {Color1, Color2, Color3, Color4}
        ' 左上、右上、右下、左下の色 （それぞれ、中心色と隣接するようにする）
        pathGradientBrush.SurroundColors = colors
        '四角形の描画
        e.FillRectangle(pathGradientBrush, rc)
        pathGradientBrush.Dispose()
        path.Dispose()
    End Function

    Public Shared Function FillRectangleLinearGradient(ByVal obj As Object, ByVal fromColor As Color, ByVal toColor As Color _
  , ByVal mode As System.Drawing.Drawing2D.LinearGradientMode) As Integer
        ' obj is late-bound, so it must expose CreateGraphics, as a Control does. The Graphics
        ' made here is disposed at the end, so it never belongs to the caller.
        Dim g As Graphics = obj.CreateGraphics()
        Dim lgBrush As New System.Drawing.Drawing2D.LinearGradientBrush(g.VisibleClipBounds, fromColor, toColor, mode)
        g.FillRectangle(lgBrush, g.VisibleClipBounds)
        lgBrush.Dispose()
        g.Dispose()
    End Function

End Class
End Namespace
