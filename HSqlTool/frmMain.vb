' Builds the main MDI window of a SQL Server browser. It keeps a collapsible side panel holding a
' tree of registered server instances, their databases, four folders per database, and the tables,
' views, procedures and functions inside. On startup a one-shot timer runs Initialize, which hands
' WinPrm and SetPrm to HSerialize.Deserialize and then either builds the tree or opens the
' add-instance dialog; closing hands both back to HSerialize.Serialize. Double-click, Enter and
' context-menu handlers dispatch on TreeNodeDB.Types. Every database action reaches the server
' through OpenDB, which climbs from the node to its instance node and sets the shared HDatabase
' there before building a connection string.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Jaltazo
Imports Jaltazo.Forms.Dialog

Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "初期化"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "Main 初期処理"
    ''' <summary>
    ''' The panel stays hidden during Load and is shown only after Initialize has run from the timer
    ''' tick, so the form can appear before the settings and the tree are built.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.PanelTree.Visible = False
        TimerAfterLoad.Enabled = True
    End Sub
    Private Sub TimerAfterLoad_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAfterLoad.Tick
        ' The timer is switched off first so that Initialize runs once, even though the timer
        ' would keep ticking.
        TimerAfterLoad.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Initialize()
        Me.PanelTree.Visible = True

        Cursor.Current = Cursors.Default
        ' TimerMain is started only now, so the auto-hide polling never runs before WinPrm has
        ' been given to HSerialize.Deserialize.
        TimerMain.Enabled = True

    End Sub
    ''' <summary>
    ''' Any exception from reading settings or building the tree is shown in a dialog, and the form
    ''' stays open with whatever part was already set up.
    ''' </summary>
    Private Sub Initialize()
        Dim fi As FileVersionInfo
        Try
            Me.tabMenu.Dock = DockStyle.Fill

            ' パラメータを読み込み
            HSerialize.Deserialize(WinPrm, WindowParam.XML_FILENAME)
            HSerialize.Deserialize(SetPrm, SettingParam.XML_FILENAME)

            ' LastPanelTreeWidth is the width OpenPanelTree restores on reopening, so the panel
            ' starts at that width.
            Me.PanelTree.Width = WinPrm.LastPanelTreeWidth

            ' Both flags are set whatever values came back, because the panel always starts pinned
            ' and open.
            WinPrm.PanelTreePin = True          ' ツリーペインをとめている
            WinPrm.PanelTreeVisible = True      ' ツリーペインは表示状態

            fi = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            Me.Text = fi.ProductName

            ' With no enabled slot, clicking the add-instance item opens its dialog at once. If
            ' the user cancels it, the tree is left unbuilt until an instance is added through the
            ' context menu on an empty spot in the tree.
            If GetEnabledInstance() = 0 Then
                Me.mnuDbAddInstance.PerformClick()
            Else
                CreateMenu()
            End If

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the slots from 0 to MAX_INSTANCE - 1 whose Enable flag is set. An exception ends the
    ''' loop early, and the count reached so far is returned.
    ''' </summary>
    Private Function GetEnabledInstance() As Integer
        Dim Count As Integer = 0
        Try
            Dim i As Integer
            For i = 0 To SettingParam.MAX_INSTANCE - 1
                If SetPrm.Instance(i).Enable Then
                    Count += 1
                End If
            Next
        Catch ex As Exception

        End Try
        Return Count
    End Function

    ''' <summary>
    ''' Confirmation is asked only while an MDI child is open. Settings are written on every Closing
    ''' event, including one the user cancels.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If GetShowForm() > 0 Then
                If HDialog.MessageOKCancel("終了してよろしいですか？", MessageBoxIcon.Question, "確認") = DialogResult.Cancel Then
                    e.Cancel = True
                End If

            End If
            HSerialize.Serialize(SetPrm, SettingParam.XML_FILENAME)
            HSerialize.Serialize(WinPrm, WindowParam.XML_FILENAME)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Pin 操作"
    ''' <summary>
    ''' Toggles pinning. Image 0 marks pinned and image 1 unpinned, and the panel is opened or
    ''' collapsed to match.
    ''' </summary>
    Private Sub btnPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPin.Click
        If WinPrm.PanelTreePin Then
            WinPrm.PanelTreePin = False
            btnPin.ImageIndex = 1
            OpenPanelTree(False)
        Else
            WinPrm.PanelTreePin = True
            btnPin.ImageIndex = 0
            OpenPanelTree(True)
        End If
    End Sub

    ''' <summary>
    ''' Reopens a collapsed panel when the mouse enters it, but only while it is unpinned. A pinned
    ''' panel is never collapsed, so it needs no reopening.
    ''' </summary>
    Private Sub PanelTree_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelTree.MouseEnter
        If WinPrm.PanelTreeVisible Then Exit Sub    ' すでに表示している場合
        ' ピンでとめてない場合はメニューパネルを表示する
        If Not WinPrm.PanelTreePin Then
            OpenPanelTree(True)
        End If
    End Sub

    ''' <summary>
    ''' Polls the mouse while the panel is unpinned and open, and collapses it once the pointer
    ''' leaves the area.
    ''' </summary>
    Private Sub TimerMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMain.Tick
        Try
            If Not WinPrm.PanelTreePin And WinPrm.PanelTreeVisible Then
                Dim p As Point
                Dim p2 As Point
                p = MousePosition
                p2 = Me.PanelTree.PointToClient(p)
                ' The hit area is the panel plus 50 pixels to its right, with every bound
                ' exclusive. For a 200-pixel-wide panel, a pointer at client X 240 keeps it open
                ' and one at X 260 or X 0 collapses it.
                If p2.X > 0 And p2.X < Me.PanelTree.Width + 50 And p2.Y > 0 And p2.Y < PanelTree.Height Then
                Else
                    OpenPanelTree(False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opening restores the saved width and shows the tab menu. Closing first saves the current
    ''' width, so a later open can restore it, then shrinks the panel to the pin button's width so
    ''' only the button stays visible.
    ''' </summary>
    Private Sub OpenPanelTree(ByVal OpenFlag As Boolean)
        If OpenFlag Then
            Me.PanelTree.Width = WinPrm.LastPanelTreeWidth
            WinPrm.PanelTreeVisible = True
            Me.tabMenu.Visible = True
        Else
            WinPrm.LastPanelTreeWidth = Me.PanelTree.Width
            WinPrm.PanelTreeVisible = False
            Me.tabMenu.Visible = False
            Me.PanelTree.Width = Me.btnPin.Width
        End If
    End Sub

    ''' <summary>
    ''' Keeps the saved width in step with manual resizing, so the next collapse and reopen, and the
    ''' next run, use the size the user chose.
    ''' </summary>
    Private Sub Splitter_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter.SplitterMoved
        WinPrm.LastPanelTreeWidth = Me.PanelTree.Width
    End Sub

#End Region

#Region "ツリーメニュー 作成"
    ''' <summary>
    ''' Positions in the tree's image list, passed as both the normal and the selected image of each
    ''' node. The order of the members fixes the numbers, SqlServer = 0 through UserFunction = 10,
    ''' so it has to match the image list.
    ''' </summary>
    Public Enum IconIndex
        SqlServer = 0
        ServerInstance
        Db
        RootTable
        RootView
        RootStoredProcedure
        RootUserFunction
        Table
        View
        StoredProcedure
        UserFunction
    End Enum

    ''' <summary>
    ''' Rebuilds the whole tree from SetPrm: one root node, and under it one node for each enabled
    ''' slot in slot order.
    ''' </summary>
    Private Sub CreateMenu()
        Try
            Me.tv.Nodes.Clear()
            Dim tn As TreeNodeDB
            Dim tn2 As TreeNodeDB
            Dim db As Parameter.HDatabase

            tn = New TreeNodeDB("SQL Server", "", IconIndex.SqlServer, IconIndex.SqlServer, TreeNodeDB.Types.Root, "", Nothing)
            Me.tv.Nodes.Add(tn)

            Dim i As Integer
            For i = 0 To SettingParam.MAX_INSTANCE - 1
                If SetPrm.Instance(i).Enable Then
                    ' Only instance nodes get an HDatabase. It is a fresh copy of the slot's name,
                    ' login mode and credentials, with an empty database name. OpenDB later
                    ' overwrites DatabaseName on this object for every connection made beneath the
                    ' node.
                    db = New Parameter.HDatabase
                    db.InstanceName = SetPrm.Instance(i).InstanceName
                    db.DatabaseName = ""
                    db.LoginMode = SetPrm.Instance(i).LoginMode
                    db.UserID = SetPrm.Instance(i).UserID
                    db.Password = SetPrm.Instance(i).Password

                    tn2 = New TreeNodeDB(SetPrm.Instance(i).InstanceName, "", IconIndex.ServerInstance, IconIndex.ServerInstance, TreeNodeDB.Types.ServerInstance, "", db)
                    tn.Nodes.Add(tn2)
                End If
            Next

            tn.Expand()
            Me.tv.Focus()
            Me.tv.Select()

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub
#End Region

#Region "ツリーメニュー ダブルクリック"
    ''' <summary>
    ''' Loads children for instance and database nodes and opens a display window for object nodes.
    ''' The root and the four folder types fall through with no action. Functions are shown as
    ''' source text, like procedures.
    ''' </summary>
    Private Sub TreeMenu_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tv.DoubleClick
        Try
            Dim tn As TreeNodeDB
            tn = CType(tv.SelectedNode, TreeNodeDB)
            Select Case tn.Type
                Case TreeNodeDB.Types.ServerInstance
                    AddTreeDatabaseList(tn)

                Case TreeNodeDB.Types.Db
                    AddTreeDatabaseInfo(tn)

                Case TreeNodeDB.Types.Table
                    DisplayTable(tn)

                Case TreeNodeDB.Types.View
                    DisplayView(tn)

                Case TreeNodeDB.Types.StoredProcedure
                    DisplayStoredProcedure(tn)

                Case TreeNodeDB.Types.UserFunction
                    DisplayStoredProcedure(tn)

            End Select
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enter reuses the double-click path, so both act on the selected node.
    ''' </summary>
    Private Sub TreeMenu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tv.KeyDown
        If e.KeyCode = Keys.Enter Then
            TreeMenu_DoubleClick(tv, New EventArgs)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Sets the connection string and opens the connection for a node of any level below the root.
    ''' It climbs to the instance node that holds the HDatabase: one level up from a database, two
    ''' from a folder, three from an object. The instance case ignores databasename and always uses
    ''' master. The result is False when the open fails and the error has already been shown; for
    ''' the root type nothing is opened and the result is still True.
    ''' </summary>
    Private Function OpenDB(ByVal tn As TreeNodeDB, ByVal databasename As String, ByVal cn As SqlConnection) As Boolean
        Try
            Dim tn2 As TreeNodeDB
            Select Case tn.Type
                Case TreeNodeDB.Types.ServerInstance
                    ' The database name is written onto the instance node's shared HDatabase, so
                    ' every later OpenDB under that instance overwrites it again before it is
                    ' used.
                    tn.paramDB.DatabaseName = "master"
                    cn.ConnectionString = SetPrm.CreateConnectionString(tn.paramDB)
                    cn.Open()
                Case TreeNodeDB.Types.Db
                    tn2 = CType(tn.Parent, TreeNodeDB)
                    tn2.paramDB.DatabaseName = databasename
                    cn.ConnectionString = SetPrm.CreateConnectionString(tn2.paramDB)
                    cn.Open()
                Case TreeNodeDB.Types.RootTable, TreeNodeDB.Types.RootView, _
                TreeNodeDB.Types.RootStoredProcedure, TreeNodeDB.Types.RootUserFunction
                    tn2 = CType(tn.Parent.Parent, TreeNodeDB)
                    tn2.paramDB.DatabaseName = databasename
                    cn.ConnectionString = SetPrm.CreateConnectionString(tn2.paramDB)
                    cn.Open()
                Case TreeNodeDB.Types.Table, TreeNodeDB.Types.View, TreeNodeDB.Types.StoredProcedure, _
                                TreeNodeDB.Types.UserFunction
                    tn2 = CType(tn.Parent.Parent.Parent, TreeNodeDB)
                    tn2.paramDB.DatabaseName = databasename
                    cn.ConnectionString = SetPrm.CreateConnectionString(tn2.paramDB)
                    cn.Open()
            End Select

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
            Return False
        End Try

        Return True

    End Function

    ' オブジェクト名を [ ] で囲む
    Private Function QuoteName(ByVal name As String) As String
        ' Doubles every closing bracket before wrapping, so a name such as a]b becomes [a]]b] and
        ' stays a single identifier in the SELECT, EXEC and DROP statements built below.
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function

#Region "ツリーメニューにデータベースの一覧を追加"


    ''' <summary>
    ''' Replaces an instance node's children with one database node per row of the database list.
    ''' The children are cleared only after the list was read, so a failed query leaves the previous
    ''' children in place.
    ''' </summary>
    Private Sub AddTreeDatabaseList(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Dim bar As New Forms.Dialog.HStatusBarForm
        Dim inst_name As String = tn.Text
        Try
            bar.Message = "データベース一覧取得中..."
            bar.Show()
            ' Lets the status form paint before the blocking connect and query, which run on the
            ' UI thread.
            Application.DoEvents()


            OpenDB(tn, "master", cn)

            Dim tbl As New DataTable
            If GetListDB(cn, tbl, bar) Then

                tn.Nodes.Clear()

                Dim i As Integer
                Dim strName As String
                Dim tn2 As TreeNodeDB
                For i = 0 To tbl.Rows.Count - 1
                    ' Each database node keeps the instance name, so backup and restore can pass
                    ' it on later.
                    strName = tbl.Rows(i).Item("name")

                    tn2 = New TreeNodeDB(strName, strName, IconIndex.Db, IconIndex.Db, TreeNodeDB.Types.Db, inst_name, Nothing)

                    tn.Nodes.Add(tn2)
                Next

                tn.Expand()
            End If


            cn.Close()
        Catch ex As Exception
            bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
        bar.Close()
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
#End Region

#Region "ツリーメニューにデータベース内のすべてのTABLE、VIEW等を追加"
    ''' <summary>
    ''' Rebuilds a database node as four folders in a fixed order: tables at 0, views at 1,
    ''' procedures at 2 and functions at 3. The loop below relies on those indices to file each
    ''' sysobjects row.
    ''' </summary>
    Private Sub AddTreeDatabaseInfo(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Dim bar As New Forms.Dialog.HStatusBarForm
        Dim d_name As String
        Try
            bar.Message = "データベース情報取得中..."
            bar.Show()
            Application.DoEvents()
            Dim tbl As New DataTable
            d_name = tn.Text

            OpenDB(tn, d_name, cn)

            tn.Nodes.Clear()
            tn.Nodes.Add(New TreeNodeDB("テーブル", d_name, IconIndex.RootTable, IconIndex.RootTable, TreeNodeDB.Types.RootTable, tn.InstanceName, Nothing))

            tn.Nodes.Add(New TreeNodeDB("ビュー", d_name, IconIndex.RootView, IconIndex.RootView, TreeNodeDB.Types.RootView, tn.InstanceName, Nothing))
            tn.Nodes.Add(New TreeNodeDB("ストアドプロシージャ", d_name, IconIndex.RootStoredProcedure, IconIndex.RootStoredProcedure, TreeNodeDB.Types.RootStoredProcedure, _
                                        tn.InstanceName, Nothing))

            tn.Nodes.Add(New TreeNodeDB("関数", d_name, IconIndex.RootUserFunction, IconIndex.RootUserFunction, TreeNodeDB.Types.RootUserFunction, tn.InstanceName, _
                        Nothing))

            Dim tbl2 As New DataTable

            ' The four queries append into the same table, so tbl2 holds tables, then views, then
            ' procedures, then functions, each group sorted by name.
            GetListTableViewEtc(cn, tbl2, bar)

            Dim i As Integer
            Dim strName As String
            Dim strType As String
            For i = 0 To tbl2.Rows.Count - 1
                ' sysobjects.type is a two-character column, so one-letter codes come back padded,
                ' for example "U ". Trimming turns them into "U" for the comparisons. Rows of any
                ' other type are skipped.
                strType = Trim(tbl2.Rows(i).Item("type"))
                ' "S" rows are system tables, which only the system-information setting lets
                ' through, and they are filed with user tables.
                If strType = "U" Or strType = "S" Then
                    tn.Nodes(0).Nodes.Add(New TreeNodeDB(tbl2.Rows(i).Item("name"), d_name, IconIndex.Table, IconIndex.Table, TreeNodeDB.Types.Table, tn.InstanceName, Nothing))
                ElseIf strType = "V" Then
                    tn.Nodes(1).Nodes.Add(New TreeNodeDB(tbl2.Rows(i).Item("name"), d_name, IconIndex.View, IconIndex.View, TreeNodeDB.Types.View, tn.InstanceName, Nothing))
                ElseIf strType = "P" Then
                    tn.Nodes(2).Nodes.Add(New TreeNodeDB(tbl2.Rows(i).Item("name"), d_name, IconIndex.StoredProcedure, IconIndex.StoredProcedure, TreeNodeDB.Types.StoredProcedure, _
                                                         tn.InstanceName, Nothing))
                ElseIf strType = "IF" Then
                    tn.Nodes(3).Nodes.Add(New TreeNodeDB(tbl2.Rows(i).Item("name"), d_name, IconIndex.UserFunction, IconIndex.UserFunction, TreeNodeDB.Types.UserFunction, tn.InstanceName, Nothing))
                End If
            Next

            tn.Expand()

        Catch ex As Exception
            bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
        bar.Close()
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
#End Region

#Region "テーブルデータを表示"
    ''' <summary>
    ''' Reads every row of the table into a DataTable named after it and shows it in a new child
    ''' form, with the row count in the status bar. The status form is closed on both the success
    ''' path and the error path.
    ''' </summary>
    Private Sub DisplayTable(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Dim bar As New Forms.Dialog.HStatusBarForm
        Try
            bar.Message = "テーブルのデータ取得中..."
            bar.Show()
            Application.DoEvents()

            OpenDB(tn, tn.DatabaseName, cn)
            ' The name is bracket-quoted with QuoteName because it is spliced into the SQL text.
            Dim dta As New SqlDataAdapter("SELECT * FROM " & QuoteName(tn.Text), cn)

            Dim tbl As New DataTable(tn.Text)

            dta.Fill(tbl)

            dta.Dispose()

            Dim frm As DisplayTableForm = New DisplayTableForm

            frm.TableName = tn.Text
            frm.ds.Tables.Add(tbl)
            frm.Text = tn.DatabaseName & " - " & tn.Text
            frm.StatusBar.Text = "データベース：" & tn.DatabaseName & " テーブル：" & tn.Text & " 行数=" & tbl.Rows.Count
            frm.ShowForm(Me)

        Catch ex As Exception
            bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
        bar.Close()
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
#End Region

#Region "ビューデータを表示"
    ''' <summary>
    ''' Same steps as DisplayTable, aimed at a view, with "ビュー" in the status text.
    ''' </summary>
    Private Sub DisplayView(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Dim bar As New Forms.Dialog.HStatusBarForm
        Try
            bar.Message = "ビューのデータ取得中..."
            bar.Show()
            Application.DoEvents()

            OpenDB(tn, tn.DatabaseName, cn)
            Dim dta As New SqlDataAdapter("SELECT * FROM " & QuoteName(tn.Text), cn)

            Dim tbl As New DataTable(tn.Text)

            dta.Fill(tbl)

            dta.Dispose()

            Dim frm As DisplayTableForm = New DisplayTableForm

            frm.TableName = tn.Text
            frm.ds.Tables.Add(tbl)
            frm.Text = tn.DatabaseName & " - " & tn.Text
            frm.StatusBar.Text = "データベース：" & tn.DatabaseName & " ビュー：" & tn.Text & " 行数=" & tbl.Rows.Count
            frm.ShowForm(Me)

        Catch ex As Exception
            bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
        bar.Close()
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
#End Region

#Region "ストアドプロシージャを表示"
    ''' <summary>
    ''' Gets the object's definition through sp_helptext, which returns it as a series of text rows.
    ''' The rows are joined in the order they arrive and shown in a text window. The name goes in as
    ''' a parameter, so no quoting is needed.
    ''' </summary>
    Private Sub DisplayStoredProcedure(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Try
            OpenDB(tn, tn.DatabaseName, cn)

            Dim cmdText As String = "EXEC sp_helptext @objname"

            Dim dr As SqlDataReader
            Dim body As String = ""
            Dim cmd As New SqlCommand(cmdText, cn)
            cmd.Parameters.AddWithValue("@objname", tn.Text)

            dr = cmd.ExecuteReader
            While dr.Read
                body = body + dr.GetString(0)
            End While


            dr.Close()
            cn.Close()

            Dim frm As DisplayTextForm = New DisplayTextForm

            frm.Text = tn.DatabaseName & " - " & tn.Text
            frm.DisplayTextBox.Text = body
            frm.ShowForm(Me)

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
#End Region

#Region "データベース内のテーブル、ビュー、ストアドプロシージャ、関数の一覧を取得"

    ''' <summary>
    ''' Fills tbl with the name of every database from sysdatabases, sorted by name. On failure the
    ''' status form is closed, the error is shown and False is returned.
    ''' </summary>
    Private Function GetListDB(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Dim dta As SqlDataAdapter
        Try
            dta = New SqlDataAdapter("SELECT name FROM sysdatabases ORDER BY name", cn)

            dta.Fill(tbl)

        Catch ex As Exception

            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the four list queries in order on the same connection and table. Each one catches its
    ''' own errors, so a failure in one still lets the rest append their rows.
    ''' </summary>
    Private Function GetListTableViewEtc(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Try
            GetListTable(cn, tbl, bar)
            GetListView(cn, tbl, bar)
            GetListStoredProcedure(cn, tbl, bar)
            GetListUserFunction(cn, tbl, bar)


        Catch ex As Exception
            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' With system information turned on, user tables ("U") and system tables ("S") are both
    ''' listed; otherwise only user tables, minus dtproperties.
    ''' </summary>
    Private Function GetListTable(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Try
            Dim sql As String = ""
            If SetPrm.DBDisplaySystemInfo Then
                sql = "SELECT * FROM sysobjects WHERE type = 'U' OR type = 'S' ORDER BY name"
            Else
                sql = "SELECT * FROM sysobjects WHERE type = 'U' AND name <> 'dtproperties' ORDER BY name"
            End If

            Dim dta As New SqlDataAdapter(sql, cn)

            dta.Fill(tbl)

            dta.Dispose()

        Catch ex As Exception
            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' With system information turned off, the sysconstraints and syssegments views are left out.
    ''' </summary>
    Private Function GetListView(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Try
            Dim sql As String = ""
            If SetPrm.DBDisplaySystemInfo Then
                sql = "SELECT * FROM sysobjects WHERE type = 'V' ORDER BY name"
            Else
                sql = "SELECT * FROM sysobjects WHERE type = 'V' AND (name <> 'sysconstraints') AND (name <> 'syssegments') ORDER BY name"
            End If

            Dim dta As New SqlDataAdapter(sql, cn)

            dta.Fill(tbl)

            dta.Dispose()

        Catch ex As Exception
            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
        End Try

    End Function

    ''' <summary>
    ''' With system information turned off, only procedures with category 0 are listed.
    ''' </summary>
    Private Function GetListStoredProcedure(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Try
            Dim sql As String = ""
            If SetPrm.DBDisplaySystemInfo Then
                sql = "SELECT * FROM sysobjects WHERE type = 'P' ORDER BY name"
            Else
                sql = "SELECT * FROM sysobjects WHERE (type = 'P' AND category = 0) ORDER BY name"
            End If

            Dim dta As New SqlDataAdapter(sql, cn)

            dta.Fill(tbl)

            dta.Dispose()

        Catch ex As Exception
            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Both branches build the same query, so the system-information setting has no effect on the
    ''' function list, which covers inline functions ("IF") only.
    ''' </summary>
    Private Function GetListUserFunction(ByVal cn As SqlConnection, ByRef tbl As DataTable, Optional ByVal bar As HStatusBarForm = Nothing) As Boolean
        Try
            Dim sql As String = ""
            If SetPrm.DBDisplaySystemInfo Then
                sql = "SELECT * FROM sysobjects WHERE type = 'IF' ORDER BY name"
            Else
                sql = "SELECT * FROM sysobjects WHERE type = 'IF' ORDER BY name"
            End If

            Dim dta As New SqlDataAdapter(sql, cn)

            dta.Fill(tbl)

            dta.Dispose()

        Catch ex As Exception
            If Not bar Is Nothing Then bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
    End Function

#End Region

#Region "メニュー選択"
    ' 終了
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub
    ' オプション
    Private Sub mnuToolOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolOption.Click
        Dim frm As OptionDialog
        Try
            frm = New OptionDialog
            ' Any exception from the options dialog is swallowed without a message.
            frm.ShowDialog(Me)
        Catch ex As Exception

        End Try
    End Sub

    ' システム情報
    Private Sub mnuHelpSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSysInfo.Click
        DisplaySystemInfo()
    End Sub

    ' バージョン情報
    Private Sub mnuHelpVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpVersion.Click
        Dim frm As VersionForm
        Try
            frm = New VersionForm
            frm.ShowDialog()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub
#End Region

#Region "ツリーメニュー 右クリック"
    ''' <summary>
    ''' Builds the context menu fresh on each right-button release. The clicked node is selected
    ''' first, because every menu handler reads the selected node, not the click position.
    ''' </summary>
    Private Sub TreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim pSelect As New Point(e.X, e.Y)
                Dim tn As TreeNodeDB
                tn = CType(tv.GetNodeAt(pSelect), TreeNodeDB)

                ' A click on empty space offers only adding an instance, which is the route for
                ' registering one when the tree is empty.
                If tn Is Nothing Then
                    cmnDb.MenuItems.Clear()
                    cmnDb.MenuItems.Add(mnuDbAddInstance)
                    Me.cmnDb.Show(tv, pSelect)
                Else
                    tv.SelectedNode = tn
                    cmnDb.MenuItems.Clear()
                    ' blnAddSep records that a group has already been added, so the next group,
                    ' and the final Refresh entry, get a separator in front. For a table node the
                    ' menu reads display, schema, -, select, -, delete, -, refresh.
                    Dim blnAddSep As Boolean = False
                    If tn.Type = TreeNodeDB.Types.Root Then
                        blnAddSep = True
                        cmnDb.MenuItems.Clear()
                        cmnDb.MenuItems.Add(mnuDbAddInstance)
                    End If
                    If tn.Type = TreeNodeDB.Types.ServerInstance Then
                        blnAddSep = True
                        cmnDb.MenuItems.Add(mnuDbAddInstance)
                        cmnDb.MenuItems.Add(mnuDbDeleteInstance)
                        cmnDb.MenuItems.Add("-")
                        cmnDb.MenuItems.Add(mnuRootDbList)

                    End If
                    If tn.Type = TreeNodeDB.Types.Db Then
                        If blnAddSep Then
                            cmnDb.MenuItems.Add("-")
                        End If
                        blnAddSep = True
                        cmnDb.MenuItems.Add(mnuRootDbInfo)
                        cmnDb.MenuItems.Add("-")
                        cmnDb.MenuItems.Add(mnuDbBackup)
                        cmnDb.MenuItems.Add(mnuDbRestore)
                        cmnDb.MenuItems.Add("-")
                        cmnDb.MenuItems.Add(mnuDbDelete)
                    End If
                    If tn.Type = TreeNodeDB.Types.RootTable Then
                        If blnAddSep Then
                            cmnDb.MenuItems.Add("-")
                        End If
                        blnAddSep = True
                        cmnDb.MenuItems.Add(mnuRootTblList)

                    End If
                    If tn.Type = TreeNodeDB.Types.Table Then
                        If blnAddSep Then
                            cmnDb.MenuItems.Add("-")
                        End If
                        blnAddSep = True
                        cmnDb.MenuItems.Add(mnuTblDisplay)
                        cmnDb.MenuItems.Add(mnuTblDisplaySchema)
                        cmnDb.MenuItems.Add("-")
                        cmnDb.MenuItems.Add(mnuTblSelectCmd)
                        cmnDb.MenuItems.Add("-")
                        cmnDb.MenuItems.Add(mnuTblDelete)
                    End If
                    If tn.Type = TreeNodeDB.Types.View Then
                        If blnAddSep Then
                            cmnDb.MenuItems.Add("-")
                        End If
                        blnAddSep = True
                        cmnDb.MenuItems.Add(mnuViewDisplay)

                    End If
                    If blnAddSep Then
                        cmnDb.MenuItems.Add("-")
                    End If
                    cmnDb.MenuItems.Add(mnuRefresh)
                    Me.cmnDb.Show(tv, pSelect)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "ウィンドウメニュー"
    Private Sub mnuWindowTileVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowTileVertical.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub mnuWindowTileHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowTileHorizontal.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub mnuWindowCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowCascade.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub

    ''' <summary>
    ''' MdiChildren returns an array, so closing forms during the loop does not change the
    ''' collection being iterated.
    ''' </summary>
    Private Sub mnuWindowCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowCloseAll.Click
        For Each frm As Form In Me.MdiChildren
            frm.Close()
        Next
    End Sub

#End Region

#Region "ツリー右クリックメニュークリック"

    ' データベースのバックアップ
    Private Sub mnuDbBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDbBackup.Click
        ' Runs only for a database node. OpenDB connects through the instance to master, and the
        ' instance and database names go to DoBackup.
        Dim cn As New SqlClient.SqlConnection
        Try
            Dim tn As TreeNodeDB
            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.Db Then
                OpenDB(tn, "master", cn)
                BackupRestore.DoBackup(cn, tn.InstanceName, tn.DatabaseName)
                cn.Close()
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
    ' データベースのリストア
    Private Sub mnuDbRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDbRestore.Click
        ' Unlike backup, this acts on any selected node. OpenDB still connects to master through
        ' that node's instance.
        Dim cn As New SqlClient.SqlConnection
        Try
            Dim tn As TreeNodeDB
            tn = CType(tv.SelectedNode, TreeNodeDB)
            OpenDB(tn, "master", cn)
            BackupRestore.DoRestore(cn, tn.InstanceName, True)

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub

    ''' <summary>
    ''' The free-slot check runs before the dialog, so the user is told the list is full without
    ''' having to fill in the form.
    ''' </summary>
    Private Sub mnuDbAddInstance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDbAddInstance.Click
        Dim Frm As AddInstanceDialog
        Try
            Frm = New AddInstanceDialog
            ' The list is treated as full when none of the ten slots is free.
            If Array.FindIndex(SetPrm.Instance, 0, SettingParam.MAX_INSTANCE, Function(p) Not p.Enable) = -1 Then
                HDialog.MessageOK("登録可能なインスタンス数は" & SettingParam.MAX_INSTANCE & "までです。", "")
                Exit Sub
            End If
            If Frm.ShowDialog(Me) = DialogResult.OK Then
                Dim i As Integer
                Dim blnAdd As Boolean = False
                ' The new instance takes the first disabled slot. Only Enable and InstanceName are
                ' set here; the slot's other fields, such as LoginMode, keep whatever values they
                ' already held.
                For i = 0 To SettingParam.MAX_INSTANCE - 1
                    If SetPrm.Instance(i).Enable = False Then
                        SetPrm.Instance(i).Enable = True
                        SetPrm.Instance(i).InstanceName = Frm.InstanceName
                        blnAdd = True
                        Exit For
                    End If
                Next

                ' The whole tree is rebuilt, which collapses any databases that were already
                ' expanded.
                If blnAdd Then
                    CreateMenu()
                End If

            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Disables every slot whose name matches the selected node, so duplicate registrations of one
    ''' instance are all removed. Only this node leaves the tree, and SetPrm reaches disk at the
    ''' next close.
    ''' </summary>
    Private Sub mnuDbDeleteInstance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDbDeleteInstance.Click
        Try
            Dim tn As TreeNodeDB
            Dim inst_name As String

            tn = CType(tv.SelectedNode, TreeNodeDB)
            inst_name = tn.Text
            If HDialog.MessageYesNo("インスタンス [" & inst_name & "] を削除してもよろしいですか？", MessageBoxIcon.Question, "確認") = DialogResult.No Then Exit Sub
            Dim i As Integer
            For i = 0 To SettingParam.MAX_INSTANCE - 1
                If inst_name = SetPrm.Instance(i).InstanceName Then
                    SetPrm.Instance(i).Enable = False
                End If
            Next

            tn.Remove()

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub
#End Region

#Region "ツリー ダブルクリック処理呼び出し用"
    ''' <summary>
    ''' These menu items reuse the double-click path on the selected node, so listing databases and
    ''' loading database contents behave exactly like a double-click.
    ''' </summary>
    Private Sub mnuRootDbList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRootDbList.Click
        Try
            TreeMenu_DoubleClick(tv, New EventArgs)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub
    Private Sub mnuRootDbInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRootDbInfo.Click
        Try
            TreeMenu_DoubleClick(tv, New EventArgs)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub
#End Region

#Region "ツリー右クリックメニュークリック"

    ''' <summary>
    ''' Fills schema with the columns fieldname, type and length, one row per column of the named
    ''' table. Fill appends, so the caller passes an empty table. Errors are shown and leave schema
    ''' as far as it got.
    ''' </summary>
    Private Sub GetSchema(ByVal cn As SqlConnection, ByVal tablename As String, ByRef schema As DataTable)
        Try
            ' Columns are joined to systypes on xusertype, which names one type each (several
            ' types share an xtype), matched by table name passed as a parameter, and returned
            ' in column order. length is syscolumns.length.
            Dim cmdText As String = "SELECT          TOP 100 PERCENT dbo.syscolumns.name AS fieldname, " & _
                "                       dbo.systypes.name AS type," & _
                " dbo.syscolumns.length AS length " & _
                " FROM            dbo.syscolumns INNER JOIN" & _
                "                       dbo.systypes ON dbo.syscolumns.xusertype = dbo.systypes.xusertype INNER JOIN" & _
                "                       dbo.sysobjects ON dbo.syscolumns.id = dbo.sysobjects.id" & _
                " WHERE           (dbo.sysobjects.name = @tablename)" & _
                " ORDER BY     dbo.syscolumns.colorder "

            Dim cmd As SqlClient.SqlCommand
            Dim adapter As SqlClient.SqlDataAdapter
            cmd = New SqlClient.SqlCommand(cmdText, cn)
            cmd.Parameters.AddWithValue("@tablename", tablename)
            adapter = New SqlClient.SqlDataAdapter(cmd)

            adapter.Fill(schema)

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the MS_Description extended property of one column of a dbo-owned table. The column
    ''' name is trimmed before it is matched against objname. When no row matches, ExecuteScalar
    ''' yields Nothing, which is what is returned. An error is shown, and the empty starting value
    ''' is returned.
    ''' </summary>
    Private Function GetColumnComment(ByVal cn As SqlConnection, ByVal tablename As String, ByVal columnname As String) As String
        Dim ret As String = ""
        Try
            Dim cmdText As String = "SELECT          value, objname" & _
            " FROM            ::fn_listextendedproperty('MS_Description', 'user', 'dbo', 'table', @tablename, " & _
            "                'column', DEFAULT) [::fn_listextendedproperty]" & _
            " WHERE objname = @columnname"

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand(cmdText, cn)
            cmd.Parameters.AddWithValue("@tablename", tablename)
            cmd.Parameters.AddWithValue("@columnname", Trim(columnname))
            ret = CType(cmd.ExecuteScalar, String)

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        Return ret

    End Function
    ' テーブルからデータを取得
    Private Sub mnuTblDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTblDisplay.Click
        ' Context-menu entry for the same display as a double-click on a table node.
        Dim tn As TreeNodeDB
        tn = CType(tv.SelectedNode, TreeNodeDB)
        DisplayTable(tn)
    End Sub
    ' ビューからデータを取得
    Private Sub mnuViewDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDisplay.Click
        ' Context-menu entry for the same display as a double-click on a view node.
        Dim tn As TreeNodeDB
        tn = CType(tv.SelectedNode, TreeNodeDB)
        DisplayView(tn)
    End Sub

    ' テーブル一覧を一覧表にして表示
    Private Sub mnuRootTblList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRootTblList.Click
        ' Shows the table folder's sysobjects rows themselves, not their data, as a grid. It uses
        ' the same filter as the tree, so the count in the status bar matches the folder's
        ' children.
        Dim cn As New SqlClient.SqlConnection
        Try
            Dim tn As TreeNodeDB

            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.RootTable Then
                OpenDB(tn, tn.DatabaseName, cn)

                Dim tbl As New DataTable(tn.Text)
                GetListTable(cn, tbl, Nothing)
                Dim frm As DisplayTableForm = New DisplayTableForm

                frm.TableName = tn.Text
                frm.ds.Tables.Add(tbl)
                frm.Text = tn.DatabaseName & " - " & tn.Text
                frm.StatusBar.Text = "データベース：" & tn.DatabaseName & " テーブル数：" & tbl.Rows.Count
                frm.ShowForm(Me)
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub

    ' テーブルスキーマを表示する
    Private Sub mnuTblDisplaySchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTblDisplaySchema.Click
        ' Adds a comment column after the schema query and fills it with one extra query per row;
        ' a table with 12 columns costs 12 more round trips on the same open connection.
        Dim cn As New SqlClient.SqlConnection
        Try
            Dim tn As TreeNodeDB

            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.Table Then
                Dim tablename As String = tn.Text
                OpenDB(tn, tn.DatabaseName, cn)

                Dim schema As New DataTable
                GetSchema(cn, tablename, schema)
                schema.Columns.Add("comment")
                Dim i As Integer
                For i = 0 To schema.Rows.Count - 1
                    schema.Rows(i).Item("comment") = GetColumnComment(cn, tablename, CType(schema.Rows(i).Item("fieldname"), String))
                Next

                Dim frm As DisplayTableSchemaForm = New DisplayTableSchemaForm

                frm.TableName = tn.Text
                frm.ds.Tables.Add(schema)
                frm.Text = tn.DatabaseName & " - " & tn.Text
                frm.StatusBar.Text = "データベース：" & tn.DatabaseName & " テーブル：" & tn.Text
                frm.ShowForm(Me)

            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()

    End Sub

    ' SELECT文を実行する
    Private Sub mnuTblSelectCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTblSelectCmd.Click
        ' The dialog is prefilled with a SELECT of the whole table, and whatever text it returns
        ' on OK is run as is on the same connection. The result is shown in the schema form.
        Dim cn As New SqlClient.SqlConnection
        Try
            Dim tn As TreeNodeDB

            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.Table Then
                Dim tablename As String = tn.Text
                OpenDB(tn, tn.DatabaseName, cn)
                Dim frm As ExecSelectCommandDialog

                frm = New ExecSelectCommandDialog
                frm.SelectCommand = "SELECT * FROM " & QuoteName(tablename)

                If frm.ShowDialog = DialogResult.OK Then
                    Dim tbl As New DataTable
                    Dim dta As New SqlClient.SqlDataAdapter(frm.SelectCommand, cn)
                    dta.Fill(tbl)

                    Dim displayform As DisplayTableSchemaForm = New DisplayTableSchemaForm

                    displayform.TableName = tn.Text
                    displayform.ds.Tables.Add(tbl)
                    displayform.Text = tn.DatabaseName & " - " & tn.Text
                    displayform.StatusBar.Text = "データベース：" & tn.DatabaseName & " テーブル：" & tn.Text
                    displayform.ShowForm(Me)
                End If
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
    ' テーブルの削除
    Private Sub mnuTblDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTblDelete.Click
        ' Asks with No as the default button, then drops the table inside a transaction, commits,
        ' and reloads the database node so its table folder no longer lists it.
        Dim cn As New SqlClient.SqlConnection
        Dim tran As SqlClient.SqlTransaction = Nothing
        Dim tn As TreeNodeDB
        Dim cmd As SqlClient.SqlCommand
        Dim tablename As String

        Try
            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.Table Then
                tablename = tn.Text

                If MessageBox.Show("テーブル [" & tablename & "] を削除してもよろしいですか？" & vbCrLf _
                & "この操作は取り消せません。", "テーブルの削除", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub

                OpenDB(tn, tn.DatabaseName, cn)

                tran = cn.BeginTransaction
                cmd = New SqlClient.SqlCommand("DROP TABLE " & QuoteName(tablename), cn)
                cmd.Transaction = tran
                cmd.ExecuteNonQuery()
                tran.Commit()
                ' Committed: an error while the tree reloads has nothing to roll back.
                tran = Nothing
                ' tn is a table node, so two levels up is its database node.
                Dim dbNode As TreeNode = tn.Parent.Parent
                AddTreeDatabaseInfo(CType(dbNode, TreeNodeDB))
                ' The deleted table's node is gone with the reload, so the database node takes the
                ' selection before its table folder is expanded and selected.
                tv.SelectedNode = dbNode
                tv.SelectedNode.Nodes(0).Expand()
                tv.SelectedNode = tv.SelectedNode.Nodes(0)

            End If
        Catch ex As Exception
            ' tran is still set only when the failure came before the commit, so a rollback is
            ' tried only then.
            If tran IsNot Nothing Then tran.Rollback()
            ErrorDialog.MessageError(ex)
            If cn.State = ConnectionState.Open Then cn.Close()
            Exit Sub
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub
    ' データベースの削除
    Private Sub mnuDbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDbDelete.Click
        ' Connects to master rather than to the database itself, because SQL Server will not drop
        ' a database that is the current database of the connection.
        Dim cn As New SqlClient.SqlConnection
        Dim tn As TreeNodeDB
        Dim cmd As SqlClient.SqlCommand

        Try
            tn = CType(tv.SelectedNode, TreeNodeDB)
            If tn.Type = TreeNodeDB.Types.Db Then
                If MessageBox.Show("データベース [" & tn.DatabaseName & "] を削除してもよろしいですか？" & vbCrLf _
                & "この操作は取り消せません。", "データベースの削除", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub

                OpenDB(tn, "master", cn)

                cmd = New SqlClient.SqlCommand("DROP DATABASE " & QuoteName(tn.DatabaseName), cn)
                cmd.ExecuteNonQuery()
                ' Rebuilds the instance's database list over its own new connection, so the
                ' dropped database disappears from the tree.
                AddTreeDatabaseList(CType(tn.Parent, TreeNodeDB))

            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub

    ''' <summary>
    ''' Returns the number of open MDI children, which decides whether closing asks for
    ''' confirmation.
    ''' </summary>
    Private Function GetShowForm() As Integer
        Dim i As Integer = 0
        Try
            Dim frm As Form
            For Each frm In Me.MdiChildren
                i += 1
            Next
        Catch ex As Exception

        End Try

        Return i

    End Function
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Dim tn As TreeNodeDB
        tn = CType(tv.SelectedNode, TreeNodeDB)
        ' Refresh reloads the parent. On a database node, for example, it rebuilds the instance's
        ' database list; a table, view, procedure or function sits in a folder that has no action,
        ' so its database is reloaded. The root has no parent and nothing to reload.
        If tn.Parent Is Nothing Then Exit Sub
        tv.SelectedNode = tv.SelectedNode.Parent
        If tn.Type >= TreeNodeDB.Types.Table AndAlso tn.Type <= TreeNodeDB.Types.UserFunction Then tv.SelectedNode = tv.SelectedNode.Parent
        ' The double-click handler reads the selected node and ignores its sender, so moving the
        ' selection above is what picks the node to reload.
        TreeMenu_DoubleClick(tv.SelectedNode, New EventArgs)
    End Sub

    Private Sub mnuStoredExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStoredExecute.Click
        Dim tn As TreeNodeDB
        tn = CType(tv.SelectedNode, TreeNodeDB)
        StoredExecute(tn)
    End Sub

    ''' <summary>
    ''' Runs the procedure with no arguments as an EXEC statement and shows its first result set in
    ''' a new child form, with the row count in the status bar.
    ''' </summary>
    Private Sub StoredExecute(ByVal tn As TreeNodeDB)
        Dim cn As New SqlClient.SqlConnection
        Dim bar As New Forms.Dialog.HStatusBarForm
        Try
            bar.Message = "実行中..."
            bar.Show()
            Application.DoEvents()

            OpenDB(tn, tn.DatabaseName, cn)
            Dim dta As New SqlDataAdapter("EXEC " & QuoteName(tn.Text), cn)

            Dim tbl As New DataTable(tn.Text)

            dta.Fill(tbl)

            dta.Dispose()

            Dim frm As DisplayTableForm = New DisplayTableForm

            frm.TableName = tn.Text
            frm.ds.Tables.Add(tbl)
            frm.Text = tn.DatabaseName & " - " & tn.Text
            frm.StatusBar.Text = "データベース：" & tn.DatabaseName & " ストアドプロシージャ：" & tn.Text & " 行数=" & tbl.Rows.Count
            frm.ShowForm(Me)

        Catch ex As Exception
            bar.Close()
            ErrorDialog.MessageError(ex)
        End Try
        bar.Close()
        If cn.State = ConnectionState.Open Then cn.Close()
    End Sub

#End Region

End Class
