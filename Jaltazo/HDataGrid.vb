' Extends the Windows Forms DataGrid so Tab and Enter move between editable cells by per-column
' stop rules, and filters function keys and row deletion. ProcessCmdKey sees each key-down first.
' It raises KeyDownEvent, swallows most function keys, and lets a BeforeRowDelete handler cancel
' Delete on a selected row. It then sends Tab, Enter and their Shift forms to TabNext or
' TabPrevious. Both read the first table style's column styles to choose which columns to skip,
' and CntStopTwice carries a StopTwice column's first press from one TabNext call to the next.
Imports Jaltazo.Forms
Imports System.ComponentModel

<ToolboxBitmap(GetType(HDataGrid), "HDataGrid.bmp")> _
Public Class HDataGrid
    Inherits DataGrid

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

    Sub New()
        InitializeComponent()
        JaltazoColor.SetGridColor(Me)
    End Sub

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_SYSKEYDOWN As Integer = &H104
    ''' <summary>
    ''' Raised for every key-down that reaches ProcessCmdKey, before any filtering. The args are not
    ''' read afterwards, so handlers cannot change what the grid then does with the key.
    ''' </summary>
    Public Event KeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Enum TabDirections
        Horizontal
        Vertical
    End Enum
    ''' <summary>
    ''' Raised when Delete is pressed on a selected current row; setting Cancel keeps the grid from
    ''' deleting it.
    ''' </summary>
    Public Event BeforeRowDelete(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Dim _TabDirection As Integer = TabDirections.Horizontal
    Public Property TabDirection() As TabDirections
        Get
            Return _TabDirection
        End Get
        Set(ByVal Value As TabDirections)
            _TabDirection = Value
        End Set
    End Property

    Public Sub SetCurrentCell(ByVal rowNum As Integer, Optional ByVal colNum As Integer = 0)
        ' Scrolls by calling the grid's vertical scroll handler with rowNum as the new scroll
        ' value, then makes that row and column the current cell.
        Dim se As New ScrollEventArgs(ScrollEventType.LargeIncrement, rowNum)
        GridVScrolled(Me, se)
        CurrentCell = New DataGridCell(rowNum, colNum)
    End Sub

    Public Sub VScrolled(ByVal rowNum As Integer)
        Dim se As New ScrollEventArgs(ScrollEventType.LargeIncrement, rowNum)
        GridVScrolled(Me, se)
    End Sub

    ''' <summary>
    ''' Counts forward presses made on a StopTwice column; it lives across TabNext calls and is
    ''' cleared only when the second press moves on.
    ''' </summary>
    Dim CntStopTwice As Integer = 0
    Protected Overrides Function ProcessCmdKey(ByRef Msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean

        If Msg.Msg = WM_KEYDOWN Or Msg.Msg = WM_SYSKEYDOWN Then
            'Bug : keydown event in datagrid dipanggil 2 x 
            'Processing Key(s) The tab key should move the next cell in textbox logically. 
            'Maybe We need this function to function properly under this situation.
            '13 = Enter 
            '46 = delete

            '112 - 123 = F1 - F12, Kecuali; 113 & 121
            Dim args As New KeyEventArgs(KeyData)
            RaiseEvent KeyDownEvent(Me, args)

            ' KeyData carries modifier bits, so only an unmodified F1 to F12 falls in this range;
            ' Shift+F5, for example, is far above Keys.F12 and skips this block.
            If (KeyData >= Keys.F1 And KeyData <= Keys.F12) Then
                ' Only F2 and F10 reach the base grid; returning True for the others marks them
                ' handled, so the grid never acts on them.
                If KeyData = Keys.F2 Or KeyData = Keys.F10 Then
                    Return MyBase.ProcessCmdKey(Msg, KeyData)
                Else
                    Return True
                End If
            End If

            If KeyData = Keys.Delete Then
                ' CurrentRowIndex is -1 on an empty grid. Delete on an unselected row goes on to
                ' the base grid without raising the event.
                If Not CurrentRowIndex < 0 Then
                    If IsSelected(CurrentRowIndex) Then
                        Dim e1 As New System.ComponentModel.CancelEventArgs
                        e1.Cancel = False
                        RaiseEvent BeforeRowDelete(Me, e1)
                        If e1.Cancel Then
                            'exit procedure
                            Msg.WParam = IntPtr.Zero
                            Return True
                        End If
                    End If
                End If
            End If

            ' An uncancelled Delete falls through to here and reaches the base grid through Case
            ' Else.
            If TabDirection = TabDirections.Horizontal Then
                Select Case KeyData
                    Case Keys.Tab, Keys.Enter
                        TabNext()
                        Return True
                    ' Keys.Shift Or Keys.Tab matches Shift+Tab exactly; Ctrl or Alt with Tab goes
                    ' to the base grid.
                    Case Keys.Shift Or Keys.Tab, Keys.Shift Or Keys.Enter
                        TabPrevious()
                        Return True
                    Case Else
                        Return MyBase.ProcessCmdKey(Msg, KeyData)
                End Select
            ElseIf TabDirection = TabDirections.Vertical Then
                Select Case KeyData
                    Case Keys.Tab, Keys.Enter
                        TabNext()
                        Return True
                    Case Keys.Shift Or Keys.Tab, Keys.Shift Or Keys.Enter
                        TabPrevious()
                        Return True
                    Case Else
                        Return MyBase.ProcessCmdKey(Msg, KeyData)
                End Select
            End If
            Return MyBase.ProcessCmdKey(Msg, KeyData)
        Else
            Return MyBase.ProcessCmdKey(Msg, KeyData)
        End If
    End Function

    Private Sub TabNext()
        Dim StartCol As Integer = CurrentCell.ColumnNumber
        Dim StartRow As Integer = CurrentCell.RowNumber
        ' TableStyles(0) must exist and hold a style for the current column, or this throws.
        Dim objColumnTypeStart As Object = TableStyles(0).GridColumnStyles(StartCol)
        Dim NewRow As Integer
        Dim NewCol As Integer

        If TabDirection = TabDirections.Horizontal Then

            'Check whether current col is StopTwice
            If objColumnTypeStart.GetType = GetType(HDataGridTextBoxColumn) Then
                If DirectCast(objColumnTypeStart, HDataGridTextBoxColumn).TabStopType = HDataGridTextBoxColumn.TabStopTypes.StopTwice Then
                    ' On the first press on a StopTwice column, count it and stay in the cell. On
                    ' the second, reset the count and move on as usual.
                    If CntStopTwice = 0 Then
                        CntStopTwice += 1
                        Exit Sub
                    Else
                        CntStopTwice = 0
                    End If
                End If
            End If

            NewCol = StartCol + 1
            NewRow = StartRow

            ' Tries at most as many columns as the style has, so a row with no stop columns cannot
            ' loop forever. Passing the last column, on screen or not, wraps to column 0 of the next
            ' row. For example, with 5 columns, moving on from column 4 goes to column 0 of the
            ' next row.
            For i As Integer = 0 To TableStyles(0).GridColumnStyles.Count - 1
                If NewCol > TableStyles(0).GridColumnStyles.Count - 1 Then
                    NewCol = 0
                    NewRow += 1
                End If

                Dim objColumnTypeNext As Object = TableStyles(0).GridColumnStyles(NewCol)
                ' The type test is exact, so a subclass such as HDataGridTextBoxCurrencyColumn is
                ' judged like any other style. Text box columns stop unless NotStop. Other styles
                ' are skipped when zero-width or read-only. For example, from column 1 of columns
                ' 0 to 3, with column 2 NotStop, the search stops at 3.
                If objColumnTypeNext.GetType = GetType(HDataGridTextBoxColumn) Then
                    Dim ColType As HDataGridTextBoxColumn.TabStopTypes = DirectCast(objColumnTypeNext, HDataGridTextBoxColumn).TabStopType
                    If ColType = HDataGridTextBoxColumn.TabStopTypes.NotStop Then
                        NewCol += 1
                    Else
                        Exit For
                    End If
                Else
                    If objColumnTypeNext.Width = 0 Then
                        NewCol += 1
                    ElseIf objColumnTypeNext.ReadOnly = True Then
                        NewCol += 1
                    Else
                        Exit For
                    End If
                End If

            Next


        ElseIf TabDirection = TabDirections.Vertical Then
            ' Vertical movement ignores stop types and StopTwice and moves straight down in the
            ' same column.
            NewRow = StartRow + 1
            NewCol = StartCol

        End If

        CurrentCell = New DataGridCell(NewRow, NewCol)

    End Sub

    ''' <summary>
    ''' StopTwice is not applied when moving backward. Going back from the first column wraps to the
    ''' last column of the previous row.
    ''' </summary>
    Private Sub TabPrevious()
        Dim StartCol As Integer = CurrentCell.ColumnNumber
        Dim StartRow As Integer = CurrentCell.RowNumber
        Dim NewRow As Integer
        Dim NewCol As Integer

        If TabDirection = TabDirections.Horizontal Then
            NewCol = StartCol - 1
            NewRow = StartRow

            For i As Integer = 0 To TableStyles(0).GridColumnStyles.Count - 1
                ' Uses the same skip rules as TabNext. For example, with 3 columns, Shift+Tab from
                ' column 0 of row 5 tries column 2 of row 4.
                If NewCol < 0 Then
                    NewCol = TableStyles(0).GridColumnStyles.Count - 1
                    NewRow -= 1
                End If

                Dim Columntype As Object = TableStyles(0).GridColumnStyles(NewCol)
                If Columntype.GetType = GetType(HDataGridTextBoxColumn) Then
                    If DirectCast(Columntype, HDataGridTextBoxColumn).TabStopType = HDataGridTextBoxColumn.TabStopTypes.NotStop Then
                        NewCol -= 1
                    Else
                        Exit For
                    End If
                Else
                    If TableStyles(0).GridColumnStyles(NewCol).Width = 0 Then
                        NewCol -= 1
                    ElseIf TableStyles(0).GridColumnStyles(NewCol).ReadOnly Then
                        NewCol -= 1
                    Else
                        Exit For
                    End If
                End If
            Next
        ElseIf TabDirection = TabDirections.Vertical Then
            NewCol = StartCol
            NewRow = StartRow - 1

            ' Vertical movement stops at row 0, so Shift+Tab in the first row stays there.
            If NewRow < 0 Then
                NewRow = 0
            End If
        End If

        CurrentCell = New DataGridCell(NewRow, NewCol)

    End Sub

    ''' <summary>
    ''' Passing -1, the default, means the current column. Any failure, such as no table style or an
    ''' out-of-range index, returns an empty string.
    ''' </summary>
    Public Function GetColumnMappingName(Optional ByVal col As Integer = -1) As String
        Dim result As String = ""
        Try
            If col = -1 Then col = CurrentCell.ColumnNumber
            result = TableStyles(0).GridColumnStyles(col).MappingName
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the position of the first column style whose MappingName equals mapname, or -1 when
    ''' none matches or the first table style is missing.
    ''' </summary>
    Function GetColumnIndex(ByVal mapname As String) As Integer
        Dim result As Integer = -1
        Dim colx As DataGridColumnStyle
        Dim i As Integer
        Try
            i = 0
            For Each colx In TableStyles(0).GridColumnStyles

                If colx.MappingName = mapname Then
                    result = i
                    Exit For
                End If

                i += 1
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

End Class
