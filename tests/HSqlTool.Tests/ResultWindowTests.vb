Imports System.Text
Imports Xunit

''' <summary>T8, T16, T17 and T18: the table list window, CSV saving and row filters of the result windows.</summary>
Public Class ResultWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own server process with a fresh data folder. Dispose stops it, so rows
    ''' and tables added by one test never reach another.
    ''' </summary>
    Private ReadOnly Server As New SqlServerStandIn
    Private ReadOnly Frm As HSqlTool.frmMain
    Private ReadOnly Db As TreeNode
    ''' <summary>
    ''' Saved CSV files go into this unique folder under the temp path. Dispose deletes it together
    ''' with every file in it.
    ''' </summary>
    Private ReadOnly Work As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Sales starts with customers 1 (山田) and 2 (NULL name). Customer 3 (田中) is added so the filter
    ''' tests see three rows. The main window then opens on this server's instance and the Sales
    ''' node is opened.
    ''' </summary>
    Public Sub New()
        Server.CreateSales()
        Server.Execute("Sales", "INSERT INTO Customer VALUES (3, N'田中', 7, '2021-05-06')")
        Frm = OpenMain({Server.InstanceName})
        Db = OpenDatabase(Frm, "Sales")
        IO.Directory.CreateDirectory(Work)
        Jaltazo.HEnvironment.GetEnvironmentFolder(Jaltazo.HEnvironment.FolderTypes.ExportFolder, True)
    End Sub

    ''' <summary>
    ''' Windows are closed first. Then the server process is stopped and its data folder removed,
    ''' and the save folder is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        Server.Dispose()
        IO.Directory.Delete(Work, True)
    End Sub

    Private Function OpenCustomer() As HSqlTool.DisplayTableForm
        ' Db.Nodes(0).Nodes(0) is the Customer table node. Double-clicking it opens a
        ' DisplayTableForm, and Single throws unless exactly one such child is open.
        DoubleClick(Frm, Db.Nodes(0).Nodes(0))
        Return Frm.MdiChildren.OfType(Of HSqlTool.DisplayTableForm).Single()
    End Function

    ''' <summary>Presses F4 on a result window and saves to a file in Work; returns the folder the save dialog started in.</summary>
    Private Function SaveWithF4(ByVal window As Jaltazo.Forms.HFunctionForm, ByVal fileName As String) As String
        ' If no file dialog appears, this stays Nothing, and the caller's folder comparison fails.
        Dim startFolder As String = Nothing
        ' Forms that are not file dialogs are left to the Cancel answer. For the save dialog,
        ' InitialDirectory is read before the target path is typed and Save pressed, because the
        ' typed path replaces where the dialog started.
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                          If Not IsFileDialog(f) Then Return
                                                          startFolder = CType(DialogOf(f), FileDialog).InitialDirectory
                                                          AnswerFileDialog(f, IO.Path.Combine(Work, fileName))
                                                      End Sub)
            ' F4 opens the modal save dialog, and the answerer's timer handles it while
            ' PerformClick is still waiting. Ending the Using stops the timer.
            window.FunctionKey.Key4.PerformClick()
        End Using
        Return startFolder
    End Function

    <Fact>
    Public Sub SaveTableAsShiftJisCsv_FromTheExportFolder()
        ' A comma or quote in a text is quoted; 64-bit integers and bits are written.
        Server.Execute("Sales", "ALTER TABLE Customer ADD points bigint")
        Server.Execute("Sales", "ALTER TABLE Customer ADD vip bit")
        Server.Execute("Sales", "UPDATE Customer SET points = 5000000000, vip = 1, name = N'田中, ""二郎""' WHERE id = 3")
        Dim window As HSqlTool.DisplayTableForm = OpenCustomer()
        Dim startFolder As String = SaveWithF4(window, "Customer.csv")
        Assert.Equal(Jaltazo.HEnvironment.GetEnvironmentFolder(Jaltazo.HEnvironment.FolderTypes.ExportFolder), startFolder)
        ' Code page 932 is Shift JIS, so the Japanese names only read back correctly if the file
        ' was written in it.
        Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(Work, "Customer.csv"), Encoding.GetEncoding(932))
        ' Money is written with four decimals and dates through DateTime.ToString, both in the
        ' current culture. NULL becomes an empty field. In row 3 the name 田中, "二郎" is quoted, with
        ' each inner quote doubled.
        Assert.Equal({"1,山田," & 12.5D.ToString("0.0000") & "," & New DateTime(2020, 1, 2, 3, 4, 5).ToString() & ",,",
                      "2,," & 3D.ToString("0.0000") & ",,,",
                      "3,""田中, """"二郎""""""," & 7D.ToString("0.0000") & "," & New DateTime(2021, 5, 6).ToString() & ",5000000000,True"}, lines)
    End Sub

    <Fact>
    Public Sub SelectionFilters_TypedFilter_AndClear()
        ' DataGridCell takes row, then column. Column 1 is name and row 0 holds 山田.
        Dim window As HSqlTool.DisplayTableForm = OpenCustomer()
        Dim view As DataView = window.ds.Tables(0).DefaultView
        window.GridView.CurrentCell = New DataGridCell(0, 1)
        window.mnuFilterSelect.PerformClick()
        Assert.Equal("[name]='山田'", view.RowFilter)
        Assert.Equal("行数 = 1 / 3    フィルタ：[name]='山田' ", window.StatusBar.Text)
        window.mnuUnAllFilter.PerformClick()
        Assert.Equal("行数 = 3 / 3    ", window.StatusBar.Text)

        ' Row 2 holds 田中. Excluding it leaves only 山田, because the NULL-name row fails a <>
        ' comparison as well.
        window.GridView.CurrentCell = New DataGridCell(2, 1)
        window.mnuFilterNotSelect.PerformClick()
        Assert.Equal("[name]<>'田中'", view.RowFilter)
        Assert.Equal(1, view.Count)

        ' The input dialog opens holding the current filter. Act replaces that filter and presses
        ' OK, so the Cancel answer is never used.
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                          Dim dlg As HSqlTool.SetRowFilterDialog = CType(f, HSqlTool.SetRowFilterDialog)
                                                          Assert.Equal("[name]<>'田中'", dlg.txtFilterValue.Text)
                                                          dlg.txtFilterValue.Text = "id >= 2"
                                                          dlg.btnOk.PerformClick()
                                                      End Sub)
            window.mnuFilterInput.PerformClick()
        End Using
        Assert.Equal("id >= 2", view.RowFilter)
        ' id >= 2 keeps customers 2 and 3.
        Assert.Equal(2, view.Count)

        ' A NULL cell picks the NULL rows.
        window.mnuUnAllFilter.PerformClick()
        ' Row 1's name is NULL, so selecting it gives IS NULL instead of a comparison with a
        ' value.
        window.GridView.CurrentCell = New DataGridCell(1, 1)
        window.mnuFilterSelect.PerformClick()
        Assert.Equal("[name] IS NULL", view.RowFilter)
        Assert.Equal({2}, view.Cast(Of DataRowView).Select(Function(r) CInt(r("id"))).ToArray())
    End Sub

    ''' <summary>
    ''' Column 1 is name, 2 is price and 3 is born. Rows counts the matches among the three
    ''' customers. For example, "を含む" 田 matches 山田 and 田中, giving 2. Price &gt; 5 matches 12.5 and
    ''' 7, giving 2, while price &lt; 7 matches only 3, giving 1.
    ''' </summary>
    <Theory>
    <InlineData(1, "と等しい", "田中", "[name] = '田中'", 1)>
    <InlineData(1, "と等しくない", "田中", "[name] <> '田中'", 1)>
    <InlineData(1, "で始まる", "山", "[name] LIKE '山*'", 1)>
    <InlineData(1, "で始まらない", "山", "[name] NOT LIKE '山*'", 1)>
    <InlineData(1, "で終わる", "中", "[name] LIKE '*中'", 1)>
    <InlineData(1, "で終わらない", "中", "[name] NOT LIKE '*中'", 1)>
    <InlineData(1, "を含む", "田", "[name] LIKE '*田*'", 2)>
    <InlineData(1, "を含まない", "山", "[name] NOT LIKE '*山*'", 1)>
    <InlineData(1, "NULL", "", "[name] IS NULL", 1)>
    <InlineData(1, "NULL以外", "", "[name] NOT IS NULL", 2)>
    <InlineData(1, "空白またはNULL", "", "[name] IS NULL OR [name] = ''", 1)>
    <InlineData(1, "空白またはNULL以外", "", "[name] NOT IS NULL AND [name] <> ''", 2)>
    <InlineData(2, "より大きい", "5", "[price] > 5", 2)>
    <InlineData(2, "以上", "7", "[price] >= 7", 2)>
    <InlineData(2, "より小さい", "7", "[price] < 7", 1)>
    <InlineData(2, "以下", "7", "[price] <= 7", 2)>
    <InlineData(3, "より大きい", "2021/01/01", "[born] > '2021/01/01'", 1)>
    Public Sub FilterValueDialog_EveryOperator(ByVal column As Integer, ByVal op As String, ByVal value As String, ByVal filter As String, ByVal rows As Integer)
        Dim window As HSqlTool.DisplayTableForm = OpenCustomer()
        window.GridView.CurrentCell = New DataGridCell(0, column)
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                          Dim dlg As HSqlTool.FilterValueDialog = CType(f, HSqlTool.FilterValueDialog)
                                                          ' The operator list may still be empty when Act
                                                          ' runs, so messages are pumped until it has items
                                                          ' before one is chosen.
                                                          PumpUntil(Function() dlg.cboOperator.Items.Count > 0)
                                                          dlg.cboOperator.SelectedItem = op
                                                          dlg.txtFilterValue.Text = value
                                                          dlg.btnOk.PerformClick()
                                                      End Sub)
            window.mnuFilterSearch.PerformClick()
        End Using
        Assert.Equal(filter, window.ds.Tables(0).DefaultView.RowFilter)
        Assert.Equal(rows, window.ds.Tables(0).DefaultView.Count)
    End Sub

    <Fact>
    Public Sub SaveTableDesignAsCsv_FromMyDocuments()
        ' The schema menu item on the Customer node opens a DisplayTableSchemaForm.
        Choose(Frm, Db.Nodes(0).Nodes(0), Frm.mnuTblDisplaySchema)
        Dim window As HSqlTool.DisplayTableSchemaForm = Frm.MdiChildren.OfType(Of HSqlTool.DisplayTableSchemaForm).Single()
        Dim startFolder As String = SaveWithF4(window, "Customer_Schema.csv")
        ' Trailing separators are trimmed on both sides, so only the folder itself is compared.
        ' Table designs are expected to start in My Documents, not the export folder.
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).TrimEnd("/"c, "\"c), startFolder.TrimEnd("/"c, "\"c))
        Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(Work, "Customer_Schema.csv"), Encoding.GetEncoding(932))
        ' Each line holds the column name, type, length and column comment. Only name has a
        ' comment (顧客名). Its length is 100 for nvarchar(50), two bytes per character.
        Assert.Equal({"id,int,4,", "name,nvarchar,100,顧客名", "price,money,8,", "born,datetime,8,"}, lines)
    End Sub

    <Fact>
    Public Sub TableListWindow_CountsTablesAndTakesItsGridStyle()
        Server.Execute("Sales", "CREATE TABLE Item (code int)")
        ' The table list is chosen on Db.Nodes(0). With Item added, it is expected to list exactly
        ' Customer and Item, and the view is not among them.
        Choose(Frm, Db.Nodes(0), Frm.mnuRootTblList)
        Dim window As HSqlTool.DisplayTableForm = Frm.MdiChildren.OfType(Of HSqlTool.DisplayTableForm).Single()
        Assert.Equal("データベース：Sales テーブル数：2", window.StatusBar.Text)
        Assert.Equal({"Customer", "Item"}, window.ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name"))).ToArray())
        ' The grid's table style must map to the list table's name; only then does it apply,
        ' including its <NULL> text for empty cells.
        Assert.Equal(window.ds.Tables(0).TableName, window.GridView.TableStyles(0).MappingName)
        Assert.Equal("<NULL>", window.GridView.TableStyles(0).GridColumnStyles(0).NullText)
    End Sub
End Class
