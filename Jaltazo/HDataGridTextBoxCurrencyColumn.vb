' Paints a numeric column through its own DrawData, which every Paint overload calls, and reuses
' the inherited row colours. The cell value is turned into text, parsed as Decimal and formatted
' with DecimalPlace places. When that fails, drawing falls back to the base column's plain
' rendering.
Imports Jaltazo.Forms
Imports Jaltazo.Forms.Dialog

''' <summary>
''' Draws a numeric cell right-aligned with thousands grouping, in red when the value is below zero
''' and EnableRedInk is on.
''' </summary>
Public Class HDataGridTextBoxCurrencyColumn
    Inherits HDataGridTextBoxColumn

#Region "Hanya jika akan menambakan controls manual"
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

    ''' <summary>
    ''' These fields are separate from the base class's. DrawData still uses the inherited TextBox
    ''' for the font and default text colour.
    ''' </summary>
    Dim text As New TextBox
    Dim isEditing As Boolean
    Private _margin As PointF

    Public Property EnableRedInk() As Boolean = True
    ''' <summary>
    ''' Zero or a negative value shows no decimal part.
    ''' </summary>
    Public Property DecimalPlace() As Integer = 2

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, _
     ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)

        DrawData(g, bounds, source, rowNum)

    End Sub
    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, _
     ByVal bounds As Rectangle, ByVal source As CurrencyManager, _
     ByVal rowNum As Integer, ByVal alignToRight As Boolean)

        DrawData(g, bounds, source, rowNum)

    End Sub
    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, _
     ByVal bounds As Rectangle, ByVal source As CurrencyManager, _
     ByVal rowNum As Integer, ByVal backBrush As Brush, _
     ByVal foreBrush As Brush, ByVal alignToRight As Boolean)

        DrawData(g, bounds, source, rowNum)

    End Sub
    Private Sub DrawData(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)
        Try
            Dim bshBackColor As Brush
            Dim bshForeColor As Brush
            Dim ColValue As String
            ' DBNull becomes NullText first. Any other value is converted to String implicitly and
            ' parsed back by CDec.
            If IsDBNull(Me.GetColumnValueAtRow(source, rowNum)) = True Then
                ColValue = Me.NullText
            Else
                ColValue = Me.GetColumnValueAtRow(source, rowNum)
            End If

            Dim Data As String = ""
            ' A value that CDec cannot convert, including a non-numeric NullText, throws here, and
            ' the Catch paints the cell as plain text.
            Dim NumVal As Decimal = CDec(ColValue)
            ' DecimalPlace places are shown. For example, with 2, 1234567.891 shows as 1,234,567.89
            ' and -1500 as -1,500.00; with 0, as 1,234,568 and -1,500.
            Data = Strings.Format(NumVal, "###,###,##0" & If(DecimalPlace > 0, "." & New String("0"c, DecimalPlace), ""))

            If rowNum Mod 2 = 0 Then
                bshBackColor = New SolidBrush(Backcolor)
            Else
                bshBackColor = New SolidBrush(AlternatingBackColor)
            End If

            g.FillRectangle(bshBackColor, bounds)
            ' The sign test parses ColValue again. With EnableRedInk off, negatives use the
            ' inherited TextBox's foreground colour like all other values.
            If EnableRedInk AndAlso CDec(ColValue) < 0 Then
                bshForeColor = New SolidBrush(Color.Red)
            Else
                bshForeColor = New SolidBrush(TextBox.ForeColor)
            End If

            Dim sf As New StringFormat
            ' Always right-aligned; the column's Alignment setting is not consulted.
            sf.Alignment = StringAlignment.Far
            Dim rectLayoutArea As New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height)
            rectLayoutArea.Inflate(-_margin.X, -_margin.Y)
            g.DrawString(Data, TextBox.Font, bshForeColor, rectLayoutArea, sf)
            bshBackColor.Dispose()
            bshForeColor.Dispose()
            sf.Dispose()
        Catch ex As Exception
            ' The Nothing brushes are never used, because the base seven-argument Paint ignores
            ' its brushes and draws with ConvertObjectToString and the column colours. A
            ' non-numeric string therefore shows as stored, and DBNull shows as NullText.
            MyBase.Paint(g, bounds, source, rowNum, Nothing, Nothing, False)
        End Try
    End Sub

End Class
