' Shows a DataGrid text column that cannot be edited, shades rows in two alternating colors and
' colors the text of certain cell values. The constructor locks the column. The seven-argument
' Paint chooses the brushes and passes drawing to the base class. The other overrides are empty,
' so the remaining paint overloads, edit, commit and abort do nothing.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls

Public Class DataGridTextBoxColumnReadOnly
    Inherits DataGridTextBoxColumn
    ''' <summary>
    ''' Default shading for even-numbered rows, read by Paint through the Backcolor property.
    ''' </summary>
    Private _BackColor As Color = Color.LightGray
    Private _AlternatingBackColor As Color = Color.Silver
    Public Sub New()
        MyBase.New()
        MyBase.ReadOnly = True '２０１０／１／２２
        ' Keeps Tab navigation from landing on the column's hosted text box.
        MyBase.TextBox.TabStop = False '２０１０／１／２３
    End Sub
    '２０１０／１／２２
    Public Property Backcolor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            _BackColor = Value
        End Set
    End Property
    '２０１０／１／２２
    Public Property AlternatingBackColor() As Color
        Get
            Return _AlternatingBackColor
        End Get
        Set(ByVal Value As Color)
            _AlternatingBackColor = Value
        End Set
    End Property
    '２０１０／１／２２
    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                    ByVal bounds As System.Drawing.Rectangle, _
                    ByVal source As System.Windows.Forms.CurrencyManager, _
                    ByVal rowNum As Integer, _
                    ByVal backBrush As System.Drawing.Brush, _
                    ByVal foreBrush As System.Drawing.Brush, _
                    ByVal alignToRight As Boolean)

        ' Text is black by default, replacing the fore brush the caller passed, unless a matching
        ' cell value below changes it.
        foreBrush = Brushes.Black

        ' Row 0 gets Backcolor (LightGray by default), row 1 gets AlternatingBackColor (Silver),
        ' and row 2 gets Backcolor again.
        If rowNum Mod 2 = 0 Then
            backBrush = New SolidBrush(Backcolor)
        Else
            backBrush = New SolidBrush(AlternatingBackColor)
        End If
        '２０１０／２／１２
        Dim CellValue As Object = Me.GetColumnValueAtRow(source, rowNum)
        ' DBNull cells skip the checks and stay black. Other values are converted to String and
        ' compared with three exact literals, so any other text also stays black.
        If Not IsDBNull(CellValue) Then
            If CType(CellValue, String) = "同店" Then
                foreBrush = Brushes.Green
            ElseIf CType(CellValue, String) = "同行" Then
                foreBrush = Brushes.Blue
            ElseIf CType(CellValue, String) = "他行" Then
                foreBrush = Brushes.Red
            End If
        End If
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        ' A new SolidBrush is made on every call, so it is released here once the base class has
        ' drawn with it. The shared foreBrush is left alone.
        backBrush.Dispose()
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                    ByVal bounds As System.Drawing.Rectangle, _
                    ByVal source As System.Windows.Forms.CurrencyManager, _
                    ByVal rowNum As Integer)
    End Sub
    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                    ByVal bounds As System.Drawing.Rectangle, _
                    ByVal source As System.Windows.Forms.CurrencyManager, _
                    ByVal rowNum As Integer, _
                    ByVal alignToRight As Boolean)
    End Sub
    Protected Overloads Overrides Sub Abort(ByVal rowNum As Integer)
    End Sub

    ''' <summary>
    ''' With no Return statement, this reports False, the Boolean default.
    ''' </summary>
    Protected Overloads Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, _
                    ByVal rowNum As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The empty body means no editing control is shown for a cell.
    ''' </summary>
    Protected Overloads Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
                    ByVal rowNum As Integer, _
                    ByVal bounds As System.Drawing.Rectangle, _
                    ByVal [readOnly] As Boolean, _
                    ByVal instantText As String, _
                    ByVal cellIsVisible As Boolean)
    End Sub
    ''' <summary>
    ''' These size functions return default values: 0 for the heights and an empty Size.
    ''' </summary>
    Protected Overloads Overrides Function GetMinimumHeight() As Integer
    End Function
    Protected Overloads Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Integer
    End Function
    Protected Overloads Overrides Function GetPreferredSize(ByVal g As System.Drawing.Graphics, ByVal value As Object) As System.Drawing.Size
    End Function
End Class

End Namespace
