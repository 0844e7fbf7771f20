' Shows the first table of the form's DataSet read-only in a grid, lets the user narrow it with
' row filters built from the current cell, and saves it to a CSV file on F4. The caller must set
' TableName and fill ds before the form loads, because Load builds one column style per column of
' ds.Tables(0) and binds the grid to that table's DefaultView. Each filter menu reads the current
' cell through GetCurrentItem, rewrites DefaultView.RowFilter, and then calls DisplayStatus. The
' export runs on the UI thread and pumps messages from the writer's Progress events.
Imports Jaltazo.Data.HDb
Imports Jaltazo.Forms.Dialog.HDialog
Imports HSqlTool.Data
Imports Jaltazo
Imports Jaltazo.Forms

Public Class DisplayTableForm
    Inherits HFunctionForm

    ''' <summary>
    ''' Not Nothing only while an export runs; ExportData checks it to refuse a second export
    ''' started from a key press during progress.
    ''' </summary>
    Private Bar As Jaltazo.Forms.Dialog.HProgressBarForm
    ''' <summary>
    ''' Progress events are attached with AddHandler in ExportData, not through a Handles clause.
    ''' </summary>
    Private WithEvents Wt As HDBCsvWriter

    ''' <summary>
    ''' Prefix of the progress message, set from TableName at each export; Progress appends the row
    ''' count to it.
    ''' </summary>
    Private MsgProc As String = ""
    ''' <summary>
    ''' Used as the table style's mapping name and as the default CSV file name.
    ''' </summary>
    Public TableName As String
    Public ds As New DataSet

    ''' <summary>
    ''' Binding errors here, such as ds having no table, are swallowed and leave an empty grid;
    ''' SetGridStyle reports its own errors.
    ''' </summary>
    Private Sub DisplayTableForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Labels function key 4 as save, matching the F4 case in Do_FunctionKeyClick.
            Me.FunctionKey.Key4.Text = "保存"
            Me.SetGridStyle()
            GridView.DataSource = ds.Tables(0).DefaultView
            ' The view is made read-only, so the grid never changes rows; the filters act on this
            ' same view.
            ds.Tables(0).DefaultView.AllowNew = False
            ds.Tables(0).DefaultView.AllowDelete = False
            ds.Tables(0).DefaultView.AllowEdit = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A DataGrid applies a table style only when its MappingName matches the bound table's name,
    ''' so TableName must equal ds.Tables(0).TableName for these columns to show.
    ''' </summary>
    Private Sub SetGridStyle()
        Dim GridTs As DataGridTableStyle
        Dim tc As HDataGridTextBoxColumn
        Dim i As Integer

        Try
            ' Clearing first keeps a repeated call from adding a second style.
            GridView.TableStyles.Clear()

            GridTs = New DataGridTableStyle()
            GridTs.MappingName = TableName
            For i = 0 To ds.Tables(0).Columns.Count - 1
                tc = New HDataGridTextBoxColumn()
                With tc
                    .MappingName = ds.Tables(0).Columns(i).ColumnName
                    .HeaderText = .MappingName
                    ' Each column's edit box gets the filter menu, so right-clicking a cell opens
                    ' it.
                    .TextBox.ContextMenu = Me.cmnFilter
                    ' A database NULL shows as <NULL>, so it stays distinct from an empty string.
                    .NullText = "<NULL>"
                End With

                GridTs.GridColumnStyles.Add(tc)
            Next
            GridView.TableStyles.Add(GridTs)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    Private Sub Form_FunctionKeyClick(ByVal sender As Object, ByVal e As Jaltazo.HKeyEventArgs) Handles MyBase.FunctionKeyClick
        Me.Do_FunctionKeyClick(e.Keys, e.Shift)
    End Sub

#Region " グリッドキー処理 "
    ''' <summary>
    ''' KeyData carries modifier bits, so only a plain F4 matches Keys.F4 in Do_FunctionKeyClick.
    ''' </summary>
    Private Sub grd_KeyDownEvent(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridView.KeyDownEvent
        Me.Do_FunctionKeyClick(e.KeyData, True)
        KeyProc(e)
    End Sub
#End Region

    Private Sub DisplayTableForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyProc(e)
    End Sub

    Private Sub KeyProc(ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Only F4 acts, starting the CSV export; any other key does nothing.
    ''' </summary>
    Private Sub Do_FunctionKeyClick(ByVal key As System.Windows.Forms.Keys, ByVal shift As Boolean, _
        Optional ByVal EndFlag As Boolean = False)
        Try
            Select Case key
                Case Keys.F4
                    Me.ExportData()
            End Select
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    Private Sub ExportData()
        Dim FileName As String
        ' An export already running (its progress lets keys through) is not started again.
        If Bar IsNot Nothing Then Exit Sub
        Try
            ' Offers TableName.csv in the export folder; an empty result means the user cancelled.
            FileName = SaveFile(Me.TableName + ".csv", HEnvironment.GetEnvironmentFolder(HEnvironment.FolderTypes.ExportFolder, False), "csv", "カンマ区切りテキスト", "")
            If FileName = "" Then
                Exit Sub
            End If
            Bar = New Jaltazo.Forms.Dialog.HProgressBarForm
            Bar.Value = 0
            MsgProc = TableName + "保存中..."
            Bar.Show()
            ' The writer is made and set up before any row is written.
            Wt = New HDBCsvWriter(FileName, False)
            Wt.TrimAll = True

            ' The handler is attached before WriteAll, so progress arrives while the rows are
            ' written.
            AddHandler Wt.Progress, AddressOf Progress

            ' The DataTable itself is passed, not its filtered DefaultView.
            Wt.WriteAll(ds.Tables(0), Nothing)
            Wt.Close()
            Bar.Close()
            ' Clearing Bar lets the next export pass the guard at the top.
            Bar = Nothing
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates only when the percent rises, e.g. events at 10, 10, 11 repaint at 10 and 11 only;
    ''' DoEvents lets the bar repaint while WriteAll holds the UI thread.
    ''' </summary>
    Private Sub Progress(ByVal Percent As Integer, ByVal Number As Integer)
        If Bar.Value < Percent Then
            Bar.Value = Percent
            Bar.Message = MsgProc + CStr(Number) + "行"
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Maps the screen mouse position into the source control's coordinates and hit-tests the grid;
    ''' cells and row headers are only logged to the console, and the method changes no state.
    ''' </summary>
    Private Sub Filter_Popup(sender As System.Object, e As System.EventArgs) Handles cmnFilter.Popup
        Try
            Dim MousePos As System.Drawing.Point = System.Windows.Forms.Control.MousePosition
            Dim DisPos As System.Drawing.Point = cmnFilter.SourceControl.PointToClient(MousePos)
            Dim ht As System.Windows.Forms.DataGrid.HitTestInfo = Me.GridView.HitTest(DisPos.X, DisPos.Y)
            Dim rowIndex As Integer = -1

            Select Case ht.Type

                Case System.Windows.Forms.DataGrid.HitTestType.Cell
                    Console.WriteLine("セル'{0}'がクリックされました。", ht.Row)

                Case System.Windows.Forms.DataGrid.HitTestType.RowHeader
                    rowIndex = ht.Row
                    Console.WriteLine("行ヘッダ'{0}'がクリックされました。", ht.Row)

                Case Else
                    Exit Sub

            End Select

            If rowIndex = -1 Then
                Exit Sub
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False with no current row or on an error; otherwise it fills the ByRef row, column
    ''' and cell text.
    ''' </summary>
    Private Function GetCurrentItem( _
        Optional ByRef Row As Integer = -1, _
        Optional ByRef [Column] As Integer = -1, _
        Optional ByRef Value As String = "") As Boolean

        Dim Bm As BindingManagerBase
        Dim dr As DataRow
        Dim drv As DataRowView

        Try
            Bm = GridView.BindingContext(GridView.DataSource)

            ' Position -1 means the view has no current row, for instance when a filter hides
            ' every row.
            If Bm.Position = -1 Then
                GetCurrentItem = False
                Exit Function
            End If

            ' Current is the DataRowView at the view's position, so under a filter it is the
            ' visible row, not Rows(Position).
            drv = Bm.Current
            dr = drv.Row

            Row = GridView.CurrentCell.RowNumber
            ' The grid column number indexes the table's columns directly because SetGridStyle
            ' adds one style per column in table order.
            [Column] = GridView.CurrentCell.ColumnNumber

            ' A database NULL gives Nothing, so the filters can tell it from an empty string.
            Value = dbStr(dr(Column), Nothing)
            GetCurrentItem = True
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
            GetCurrentItem = False
        End Try
    End Function

    ''' <summary>
    ''' Keeps only rows whose column equals the current cell's value.
    ''' </summary>
    Private Sub mnuFilterSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterSelect.Click
        Dim Ret As Boolean
        Dim Column As Integer
        Dim Value As String
        Dim Row As Integer

        Try
            Ret = Me.GetCurrentItem(Row, Column, Value)

            If Not Ret Then
                Jaltazo.Forms.Dialog.HDialog.MessageError("対象が見つかりません。")
                Exit Sub
            End If

            ' Doubling quotes keeps the value inside the literal, e.g. column Name with value O'Neil
            ' gives [Name]='O''Neil'. The brackets let any column name through, and a NULL cell
            ' gives [Name] IS NULL.
            Dim Condition As String = "[" + ds.Tables(0).Columns(Column).ColumnName + "]='" + Replace(Value, "'", "''") + "'"
            If Value Is Nothing Then Condition = "[" + ds.Tables(0).Columns(Column).ColumnName + "] IS NULL"
            If ds.Tables(0).DefaultView.RowFilter = "" Then
                ds.Tables(0).DefaultView.RowFilter = Condition
            Else
                ' Each pick is joined with AND, so repeated picks narrow the rows further. The
                ' existing filter is kept whole in parentheses, so an OR in it binds first.
                ds.Tables(0).DefaultView.RowFilter = "(" + ds.Tables(0).DefaultView.RowFilter + ") AND " + Condition
            End If
            DisplayStatus()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides rows whose column equals the current cell's value; a NULL cell keeps only non-NULL
    ''' rows.
    ''' </summary>
    Private Sub mnuFilterNotSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterNotSelect.Click
        Dim Ret As Boolean
        Dim Column As Integer
        Dim Value As String
        Dim Row As Integer

        Try
            Ret = Me.GetCurrentItem(Row, Column, Value)

            If Not Ret Then
                Jaltazo.Forms.Dialog.HDialog.MessageError("対象が見つかりません。")
                Exit Sub
            End If

            Dim Condition As String = "[" + ds.Tables(0).Columns(Column).ColumnName + "]<>'" + Replace(Value, "'", "''") + "'"
            If Value Is Nothing Then Condition = "[" + ds.Tables(0).Columns(Column).ColumnName + "] IS NOT NULL"
            If ds.Tables(0).DefaultView.RowFilter = "" Then
                ds.Tables(0).DefaultView.RowFilter = Condition
            Else
                ' As with the select filter, the old filter is kept whole in parentheses and
                ' joined with AND.
                ds.Tables(0).DefaultView.RowFilter = "(" + ds.Tables(0).DefaultView.RowFilter + ") AND " + Condition
            End If

            DisplayStatus()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a dialog prefilled with the bracketed column name, its data type and the current
    ''' value, and builds the condition from the dialog's FilterString.
    ''' </summary>
    Private Sub mnuFilterSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterSearch.Click
        Dim flt As FilterValueDialog
        Dim Ret As Boolean
        Dim Column As Integer
        Dim Value As String
        Dim Row As Integer

        Try
            flt = New FilterValueDialog

            Ret = Me.GetCurrentItem(Row, Column, Value)

            If Not Ret Then
                Jaltazo.Forms.Dialog.HDialog.MessageError("対象が見つかりません。")
                Exit Sub
            End If

            flt.ColumnName = "[" + ds.Tables(0).Columns(Column).ColumnName + "]"
            flt.ColumnType = ds.Tables(0).Columns(Column).DataType

            flt.txtFilterValue.Text = Value

            If flt.ShowDialog(Me) = DialogResult.OK Then
                ' The AND joiner is added only when a filter already exists, so a first condition
                ' has no leading AND. Both sides are kept whole in parentheses, so an OR in
                ' either binds first.
                If ds.Tables(0).DefaultView.RowFilter <> "" Then
                    flt.FilterString = "(" + ds.Tables(0).DefaultView.RowFilter + ") AND (" + flt.FilterString + ")"
                End If
                ' With no earlier filter, the dialog's string is used as it stands.
                ds.Tables(0).DefaultView.RowFilter = flt.FilterString
                DisplayStatus()
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user edit the whole filter text; the result replaces the filter instead of being
    ''' joined to it, and the dialog opens only when there is a current cell.
    ''' </summary>
    Private Sub mnuFilterInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterInput.Click
        Dim rf As SetRowFilterDialog
        Dim Ret As Boolean
        Dim Column As Integer
        Dim Value As String
        Dim Row As Integer

        Try
            rf = New SetRowFilterDialog

            Ret = GetCurrentItem(Row, Column, Value)

            If Not Ret Then
                Jaltazo.Forms.Dialog.HDialog.MessageError("対象が見つかりません。")
                Exit Sub
            End If

            rf.txtFilterValue.Text = ds.Tables(0).DefaultView.RowFilter

            If rf.ShowDialog(Me) = DialogResult.OK Then
                Value = rf.FilterValue
                ' A malformed expression makes the RowFilter assignment throw, and the catch below
                ' reports it.
                ds.Tables(0).DefaultView.RowFilter = Value
                DisplayStatus()
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only refreshes the status line; the filter is left as is.
    ''' </summary>
    Private Sub mnuUnFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DisplayStatus()
    End Sub

    Private Sub mnuUnAllFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnAllFilter.Click
        ' An empty RowFilter shows every row again.
        ds.Tables(0).DefaultView.RowFilter = ""
        DisplayStatus()
    End Sub

    ''' <summary>
    ''' Shows visible over total rows, e.g. a filter leaving 25 of 1000 rows gives 行数 = 25 / 1000,
    ''' followed by the filter text when one is set.
    ''' </summary>
    Private Sub DisplayStatus()
        Dim st As String = ""

        st = st + "行数 = " + CStr(ds.Tables(0).DefaultView.Count) + " / " + CStr(ds.Tables(0).Rows.Count) + "    "

        If ds.Tables(0).DefaultView.RowFilter <> "" Then
            st = st + "フィルタ：" + ds.Tables(0).DefaultView.RowFilter + " "
        End If
        StatusBar.Text = st
    End Sub
End Class
