Imports Xunit

''' <summary>T4-T12 through frmMain's own code against the SQL Server stand-in, Windows and SQL login.</summary>
Public Class BrowseTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance per test, so each test runs against its own freshly created
    ''' server with the Sales database.
    ''' </summary>
    Private ReadOnly Server As New SqlServerStandIn

    Public Sub New()
        Server.CreateSales()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        Server.Dispose()
    End Sub

    ''' <summary>
    ''' Single fails unless exactly one open MDI child has type T. A test therefore closes such a
    ''' form before opening another of the same type.
    ''' </summary>
    Private Function Children(Of T As Form)(ByVal frm As HSqlTool.frmMain) As T
        Return frm.MdiChildren.OfType(Of T).Single()
    End Function

    <Fact>
    Public Sub DatabaseList_WindowsLogin()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        ' The first child of the first root node is the instance passed to OpenMain.
        Dim instance As TreeNode = frm.tv.Nodes(0).Nodes(0)
        DoubleClick(frm, instance)
        ' Double-clicking the instance fills in its databases, which must be exactly these, in
        ' this order.
        Assert.Equal({"master", "Sales"}, Names(instance))
    End Sub

    <Fact>
    Public Sub DatabaseList_SqlLogin()
        ' Here the list is reached through the context menu instead of a double-click, and
        ' OpenMain is called with an extra argument of 2. The result must match the Windows-login
        ' test.
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName}, 2)
        Dim instance As TreeNode = frm.tv.Nodes(0).Nodes(0)
        Choose(frm, instance, frm.mnuRootDbList)
        Assert.Equal({"master", "Sales"}, Names(instance))
    End Sub

    <Fact>
    Public Sub DatabaseContents_TablesViewsProceduresFunctions()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        ' The database node always has these four groups in this order. The other tests rely on
        ' that order when they index Nodes(0) to Nodes(3).
        Assert.Equal({"テーブル", "ビュー", "ストアドプロシージャ", "関数"}, Names(db))
        Assert.Equal({"Customer"}, Names(db.Nodes(0)))
        Assert.Equal({"CustomerNames"}, Names(db.Nodes(1)))
        Assert.Equal({"GetCustomer"}, Names(db.Nodes(2)))
        Assert.Equal({"CustomerList"}, Names(db.Nodes(3)))
    End Sub

    <Fact>
    Public Sub TableAndViewData()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        DoubleClick(frm, db.Nodes(0).Nodes(0))
        Dim table As HSqlTool.DisplayTableForm = Children(Of HSqlTool.DisplayTableForm)(frm)
        Dim t As DataTable = table.ds.Tables(0)
        Assert.Equal(2, t.Rows.Count)
        ' Rows are checked by position. The first row must hold the name and values below, and the
        ' second row must have a null name.
        Assert.Equal("山田", t.Rows(0)("name"))
        Assert.Equal(12.5D, CDec(t.Rows(0)("price")))
        ' The datetime must come back exact to the second.
        Assert.Equal(New DateTime(2020, 1, 2, 3, 4, 5), t.Rows(0)("born"))
        Assert.True(IsDBNull(t.Rows(1)("name")))
        ' The status bar must end with the row count.
        Assert.EndsWith("行数=2", table.StatusBar.Text)
        ' The view below opens a second DisplayTableForm, so this one must be closed first or
        ' Children would find two.
        table.Close()

        Choose(frm, db.Nodes(1).Nodes(0), frm.mnuViewDisplay)
        Dim view As HSqlTool.DisplayTableForm = Children(Of HSqlTool.DisplayTableForm)(frm)
        Assert.Equal(2, view.ds.Tables(0).Rows.Count)
        Assert.Contains("ビュー：CustomerNames", view.StatusBar.Text)
    End Sub

    <Fact>
    Public Sub ProcedureAndFunctionText()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        DoubleClick(frm, db.Nodes(2).Nodes(0))
        Dim text As HSqlTool.DisplayTextForm = Children(Of HSqlTool.DisplayTextForm)(frm)
        ' The procedure's source text must come back exactly, with its lines joined by CRLF.
        Assert.Equal("CREATE PROCEDURE GetCustomer @id int AS" & vbCrLf & "SELECT * FROM Customer WHERE id = @id", text.DisplayTextBox.Text)
        ' The window title is the database name and the object name, separated by " - ".
        Assert.Equal("Sales - GetCustomer", text.Text)
    End Sub

    <Fact>
    Public Sub TableDesignWithColumnComment()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        Choose(frm, db.Nodes(0).Nodes(0), frm.mnuTblDisplaySchema)
        Dim schema As DataTable = Children(Of HSqlTool.DisplayTableSchemaForm)(frm).ds.Tables(0)
        ' Schema rows follow the table's column order. Row 1 is name, the only column with a
        ' comment, and id (row 0) gives DBNull for it.
        Assert.Equal({"id", "name", "price", "born"}, schema.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("fieldname"))).ToArray())
        Assert.Equal("nvarchar", schema.Rows(1)("type"))
        Assert.Equal(100, CInt(schema.Rows(1)("length")))
        Assert.Equal("顧客名", schema.Rows(1)("comment"))
        Assert.True(IsDBNull(schema.Rows(0)("comment")))
    End Sub

    <Fact>
    Public Sub UserSelect()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        Dim offered As String = Nothing
        ' The default answer is Cancel, but the callback records the offered query, replaces it
        ' and clicks OK itself.
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                         Dim dlg As HSqlTool.ExecSelectCommandDialog = CType(f, HSqlTool.ExecSelectCommandDialog)
                                                         offered = dlg.txtSelectCommand.Text
                                                         dlg.txtSelectCommand.Text = "SELECT id FROM [Customer] WHERE price > 5"
                                                         dlg.btnOk.PerformClick()
                                                     End Sub)
            Choose(frm, db.Nodes(0).Nodes(0), frm.mnuTblSelectCmd)
        End Using
        Assert.Equal("SELECT * FROM [Customer]", offered)
        ' The result of a typed SELECT is shown in a DisplayTableSchemaForm, the same form type
        ' the design view uses.
        Dim result As DataTable = Children(Of HSqlTool.DisplayTableSchemaForm)(frm).ds.Tables(0)
        Assert.Equal(1, result.Rows.Count)
        ' The price filter leaves a single row, and its id must be 1.
        Assert.Equal(1, result.Rows(0)("id"))
    End Sub

    <Fact>
    Public Sub DeleteTable()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        Using answerer As New DialogAnswerer(DialogResult.Yes)
            Choose(frm, db.Nodes(0).Nodes(0), frm.mnuTblDelete)
            ' Exactly one confirmation must be shown, and it must name the table in brackets.
            Assert.Contains("テーブル [Customer] を削除してもよろしいですか？", answerer.Seen.Single())
        End Using
        ' The table must be gone both from the tree and from the server's sysobjects.
        Assert.Empty(db.Nodes(0).Nodes)
        Assert.Equal(0L, Server.Scalar("Sales", "SELECT count(*) FROM sysobjects WHERE type = 'U'"))
    End Sub

    <Fact>
    Public Sub DeleteDatabase()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        Dim instance As TreeNode = db.Parent
        Using New DialogAnswerer(DialogResult.Yes)
            Choose(frm, db, frm.mnuDbDelete)
        End Using
        ' After the delete, the instance node must list only master.
        Assert.Equal({"master"}, Names(instance))
    End Sub

    <Fact>
    Public Sub QueryOnMissingTable_ShowsServersMessage()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim db As TreeNode = OpenDatabase(frm, "Sales")
        Dim table As TreeNode = db.Nodes(0).Nodes(0)
        ' The table is dropped behind the program's back, so its node is still in the tree when it
        ' is double-clicked.
        Server.Execute("Sales", "DROP TABLE Customer")
        Using answerer As New DialogAnswerer(DialogResult.OK)
            DoubleClick(frm, table)
            ' The error dialog may appear after DoubleClick returns, so the test pumps until the
            ' answerer has seen a dialog or the wait runs out.
            PumpUntil(Function() answerer.Seen.Count > 0, 3000)
            Assert.Contains("Invalid object name 'Customer'.", answerer.Seen.Single())
        End Using
        ' A failed query must leave no data window open.
        Assert.Empty(frm.MdiChildren)
    End Sub
End Class
