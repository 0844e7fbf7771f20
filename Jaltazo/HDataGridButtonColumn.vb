Imports Jaltazo.Forms

''' <summary>
''' Column that draws a label in every cell. It places one Button over the cell being edited and
''' raises Button_Click on a click or a Space key.
''' </summary>
Public Class HDataGridButtonColumn
    Inherits DataGridColumnStyle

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

    Private ColButton As Button
    Dim buttonLabel As String
    Dim isEditing As Boolean
    ''' <summary>
    ''' Edit runs every time a cell is entered. This flag keeps the handlers attached only once, so
    ''' that one click raises Button_Click only once.
    ''' </summary>
    Dim isAddHandler As Boolean

    Public Event Button_Click(ByVal sender As Object, ByVal ev As EventArgs)

    ''' <summary>
    ''' Every cell shows Label, and so does the button placed over the cell being edited.
    ''' </summary>
    Public Sub New(ByVal Label As String)
        MyBase.New()
        buttonLabel = Label
        ColButton = New Button
        ColButton.Text = Label
        ColButton.Visible = False
    End Sub
    ''' <summary>
    ''' Detaches the handlers so the hidden button raises no events after a cancelled edit. The next
    ''' Edit attaches them again.
    ''' </summary>
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        isEditing = False
        If isAddHandler Then
            RemoveHandler ColButton.Click, AddressOf ComboText_Click
            RemoveHandler ColButton.KeyPress, AddressOf ComboText_KeyPress
            isAddHandler = False
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' A value is written only after a click or key press during this edit. Commit always returns
    ''' True, even if the write fails.
    ''' </summary>
    Protected Overrides Function Commit( _
     ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean

        ' Set the Visible property of the edit control to false.
        ColButton.Visible = False

        ' if the column being edited has not been modified, then
        ' return true.
        If isEditing = False Then Return True

        ' Set the column value of the specified row in the data source to the
        ' button label.
        isEditing = False

        Try
            ' Exceptions from the data source are swallowed, so a failed write still counts as
            ' committed.
            SetColumnValueAtRow(dataSource, rowNum, buttonLabel)
        Catch ex As Exception
        End Try

        ' Paint the cell.
        Invalidate()

        ' Return true to indicate that the value was successfully committed 
        ' to the data source. 
        Return True

    End Function


    Protected Overrides Sub Edit( _
     ByVal source As CurrencyManager, _
     ByVal rowNum As Integer, ByVal bounds As Rectangle, _
     ByVal [readOnly] As Boolean, ByVal instantText As String, _
     ByVal cellIsVisible As Boolean)

        ' Set the bounds of the edit control to the bounds of the
        ' cell. If the cell is not visible, hide the edit control.
        If cellIsVisible Then
            ' The button covers the cell exactly, so its bounds must follow the cell bounds passed
            ' in.
            ColButton.Bounds = bounds
            ColButton.Visible = True

            ' Invalidate the rectangle that the DataGrid's original cell 
            ' consumed so that the cell is redrawn. 
            DataGridTableStyle.DataGrid.Invalidate(bounds)
            If isAddHandler = False Then
                AddHandler ColButton.Click, AddressOf ComboText_Click
                AddHandler ColButton.KeyPress, AddressOf ComboText_KeyPress
                isAddHandler = True
            End If
            ' Give the Button the focus.
            ColButton.Focus()

        Else
            ColButton.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Height is fixed at 20 pixels, whatever the label text is.
    ''' </summary>
    Protected Overrides Function GetMinimumHeight() As Integer
        Return 20
    End Function

    Protected Overrides Function GetPreferredHeight( _
     ByVal g As Graphics, ByVal value As Object) As Integer
        Return 20
    End Function

    Protected Overrides Function GetPreferredSize( _
     ByVal g As Graphics, ByVal value As Object) As Size
        ' Just return the minimum width and height. 
        Dim s As New Size(60, 20)
        Return s
    End Function
    Protected Overrides Sub Paint( _
     ByVal g As Graphics, _
     ByVal bounds As Rectangle, _
     ByVal source As CurrencyManager, _
     ByVal rowNum As Integer)

        Paint(g, bounds, source, rowNum, False)

    End Sub
    Protected Overrides Sub Paint( _
     ByVal g As Graphics, _
     ByVal bounds As Rectangle, _
     ByVal source As CurrencyManager, _
     ByVal rowNum As Integer, _
     ByVal alignToRight As Boolean)

        ' The shorter overloads pass Brushes.White as the back brush, and the full overload fills
        ' the cell with it.
        Paint(g, bounds, source, rowNum, Brushes.White, _
          Brushes.Black, alignToRight)

    End Sub
    Private _margin As PointF
    Protected Overrides Sub Paint( _
     ByVal g As Graphics, _
     ByVal bounds As Rectangle, _
     ByVal source As CurrencyManager, _
     ByVal rowNum As Integer, _
     ByVal backBrush As Brush, _
     ByVal foreBrush As Brush, _
     ByVal alignToRight As Boolean)

        g.FillRectangle(backBrush, bounds)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim rectLayoutArea As New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height)
        rectLayoutArea.Inflate(-_margin.X, -_margin.Y)
        ' The foreBrush argument is not used. The label is always blue.
        Dim bshForeColor As Brush = Brushes.Blue
        g.DrawString(buttonLabel, DataGridTableStyle.DataGrid.Font, bshForeColor, rectLayoutArea, sf)

    End Sub

    ''' <summary>
    ''' Moves the button from its old parent into the new grid's controls so it can sit over that
    ''' grid's cells. When value is Nothing, the button is only detached.
    ''' </summary>
    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)

        ' Remove the Button from the Parent Collection
        If Not IsNothing(ColButton.Parent) Then
            ColButton.Parent.Controls.Remove(ColButton)
        End If

        ' Add the Button to the DataGrid's Collection.
        If Not IsNothing(value) Then
            value.Controls.Add(ColButton)
        End If
    End Sub

    Private Sub ComboText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Space acts as a click. Any key at all marks the cell as edited.
        If CStr(e.KeyChar) = " " Then
            RaiseEvent Button_Click(sender, e)
        End If
        isEditing = True
    End Sub

    Private Sub ComboText_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Button_Click(sender, e)
        isEditing = True
        ' Tells the grid the cell changed, so that Commit is called when the cell is left.
        MyBase.ColumnStartedEditing(ColButton)
    End Sub

End Class
