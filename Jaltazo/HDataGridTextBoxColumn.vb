' Draws a text box column's cells itself, with its own two row colours and per-type formatting,
' and holds the tab-stop setting that the grid's Tab handling reads. Choosing a ColumnType preset
' runs SetColumnDesign, which sets colours, tab stop and read-only state together; setting either
' colour by hand marks the column Custom. Every Paint overload goes to DrawData. DrawData fills
' the cell by row parity and draws the text that ConvertObjectToString produces from the row's
' value.
Imports Jaltazo.Forms
Imports Jaltazo.Forms.Dialog

Public Class HDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn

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
    ''' <summary>
    ''' Each colour assignment re-enters the ColumnType setter with Custom, which runs this method's
    ''' empty Custom case, so the recursion stops after one level. Custom leaves colours, tab stop
    ''' and read-only state as they are; Case Else covers Normal and any undefined value.
    ''' </summary>
    Private Sub SetColumnDesign()
        Select Case ColumnType
            ' NotStop makes the grid's Tab handling pass over this column, and the base column
            ' becomes read-only.
            Case ColumnTypes.ReadOnly
                Backcolor = Color.LightGray
                AlternatingBackColor = Color.Silver
                TabStopType = TabStopTypes.NotStop
                MyBase.ReadOnly = True
                TextBox.TabStop = False
            Case ColumnTypes.ColorPink
                Backcolor = Color.FromArgb(255, 255, 222, 222)
                AlternatingBackColor = Color.FromArgb(255, 255, 198, 198)
                TabStopType = TabStopTypes.Stop
                MyBase.ReadOnly = False
                TextBox.TabStop = True
            Case ColumnTypes.ColorGreen
                Backcolor = Color.FromArgb(255, 222, 255, 222)
                AlternatingBackColor = Color.FromArgb(255, 198, 255, 198)
                TabStopType = TabStopTypes.Stop
                MyBase.ReadOnly = False
                TextBox.TabStop = True
            Case ColumnTypes.ColorBlue
                Backcolor = Color.FromArgb(255, 222, 222, 255)
                AlternatingBackColor = Color.FromArgb(255, 198, 198, 255)
                TabStopType = TabStopTypes.Stop
                MyBase.ReadOnly = False
                TextBox.TabStop = True
            Case ColumnTypes.Custom
            Case Else
                Backcolor = Color.White
                AlternatingBackColor = Color.LightBlue
                TabStopType = TabStopTypes.Stop
                MyBase.ReadOnly = False
                TextBox.TabStop = True
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Normal is 0 and ColorBlue is 4; Custom is set apart at 10. Values with no case in
    ''' SetColumnDesign get the Normal look.
    ''' </summary>
    Enum ColumnTypes
        Normal
        [ReadOnly]
        ColorPink
        ColorGreen
        ColorBlue

        Custom = 10
    End Enum
    ''' <summary>
    ''' Read by the grid's TabNext and TabPrevious. Stop halts there, NotStop is passed over, and
    ''' StopTwice takes two presses to leave when moving forward.
    ''' </summary>
    Enum TabStopTypes
        [Stop]
        [NotStop]
        StopTwice
    End Enum

    Dim isEditing As Boolean
    ''' <summary>
    ''' At its default of (0,0), the Inflate call in DrawData leaves the layout rectangle equal to
    ''' the cell.
    ''' </summary>
    Private _margin As PointF

    Dim _ColumnType As ColumnTypes
    Public Property ColumnType() As ColumnTypes
        Get
            Return _ColumnType
        End Get
        Set(ByVal Value As ColumnTypes)
            _ColumnType = Value
            SetColumnDesign()
            ' The preset's colour setters switch to Custom; the chosen preset is kept.
            _ColumnType = Value
        End Set
    End Property

    Dim _BackColor As Color
    ''' <summary>
    ''' Until a preset or colour is set, this holds Color.Empty, the default for a Color field.
    ''' </summary>
    Public Property Backcolor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            ' Setting a colour directly makes ColumnType read back as Custom, so the preset no
            ' longer describes the column.
            _BackColor = Value
            ColumnType = ColumnTypes.Custom
        End Set
    End Property

    Dim _AlternatingBackColor As Color
    Public Property AlternatingBackColor() As Color
        Get
            Return _AlternatingBackColor
        End Get
        Set(ByVal Value As Color)
            _AlternatingBackColor = Value
            ColumnType = ColumnTypes.Custom
        End Set
    End Property

    Dim _TabStopType As TabStopTypes
    ''' <summary>
    ''' Independent of ColumnType: setting it leaves the preset as it is, though a later preset
    ''' overwrites it.
    ''' </summary>
    Public Property TabStopType() As TabStopTypes
        Get
            Return _TabStopType
        End Get
        Set(ByVal Value As TabStopTypes)
            _TabStopType = Value
        End Set
    End Property

    ''' <summary>
    ''' All three overloads ignore the brushes and alignToRight that the grid passes, so cells
    ''' always use the column's own colours and Alignment.
    ''' </summary>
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

            Dim Data As String = ""
            Dim ColValue As Object = GetColumnValueAtRow(source, rowNum)
            Data = ConvertObjectToString(ColValue)

            ' Text is always black. Even rows use Backcolor and odd rows AlternatingBackColor, so
            ' row 0 gets Backcolor and row 1 the alternate.
            Dim bshForeColor As Brush = New SolidBrush(Color.Black)
            Dim bshBackColor As Brush
            If rowNum Mod 2 = 0 Then
                bshBackColor = New SolidBrush(Backcolor)
            Else
                bshBackColor = New SolidBrush(AlternatingBackColor)
            End If

            g.FillRectangle(bshBackColor, bounds)
            Dim sf As New StringFormat
            ' Maps the column's Alignment to the string format: Left draws near and Right far.
            Select Case Alignment
                Case HorizontalAlignment.Left
                    sf.Alignment = StringAlignment.Near
                Case HorizontalAlignment.Center
                    sf.Alignment = StringAlignment.Center
                Case HorizontalAlignment.Right
                    sf.Alignment = StringAlignment.Far
            End Select
            Dim rectLayoutArea As New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height)
            rectLayoutArea.Inflate(-_margin.X, -_margin.Y)
            g.DrawString(Data, TextBox.Font, bshForeColor, rectLayoutArea, sf)
            bshForeColor.Dispose()
            bshBackColor.Dispose()
            sf.Dispose()
        Catch ex As Exception
            ' Any failure while reading or drawing is shown through HDialog.MessageError instead
            ' of reaching the grid's paint loop.
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only the exact runtime types below are converted. DBNull gives NullText, and a byte array or
    ''' any unlisted type gives an empty string.
    ''' </summary>
    Private Function ConvertObjectToString(ByVal obj As Object) As String
        Dim result As String = ""
        Try
            ' A Nothing value is not DBNull, so GetType throws and the Catch reports it and
            ' returns an empty string.
            If IsDBNull(obj) = False Then
                Dim T As Type = obj.GetType()
                If T Is Type.GetType("System.String") Then
                    result = CStr(obj)
                ElseIf T Is Type.GetType("System.DateTime") Then
                    ' The column's Format string applies only to dates and the decimal and
                    ' floating types; integers, bytes and Guids always use ToString.
                    If Format <> "" Then
                        result = Strings.Format(CDate(obj), Format)
                    Else
                        result = CDate(obj).ToString
                    End If
                ElseIf T Is Type.GetType("System.Decimal") Then
                    If Format <> "" Then
                        result = Strings.Format(CDec(obj), Format)
                    Else
                        result = CDec(obj).ToString
                    End If
                ElseIf T Is Type.GetType("System.Double") Then
                    If Format <> "" Then
                        result = Strings.Format(CDbl(obj), Format)
                    Else
                        result = CDbl(obj).ToString
                    End If
                ElseIf T Is Type.GetType("System.Single") Then
                    If Format <> "" Then
                        ' A Single is widened to Double before it is formatted; without a Format
                        ' it shows as the Single it is, so 0.1F shows as 0.1.
                        result = Strings.Format(CDbl(obj), Format)
                    Else
                        result = CSng(obj).ToString
                    End If
                ElseIf T Is Type.GetType("System.Int64") Then
                    result = CLng(obj).ToString
                ElseIf T Is Type.GetType("System.Int32") Then
                    result = CInt(obj).ToString
                ElseIf T Is Type.GetType("System.Int16") Then
                    result = CShort(obj).ToString
                ElseIf T Is Type.GetType("System.Byte[]") Then
                ElseIf T Is Type.GetType("System.Byte") Then
                    result = CByte(obj).ToString
                ElseIf T Is Type.GetType("System.Guid") Then
                    result = CType(obj, Guid).ToString()
                Else
                End If
            Else
                result = NullText
            End If

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
        Return result
    End Function

End Class
