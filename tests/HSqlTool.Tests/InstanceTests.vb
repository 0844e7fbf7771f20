Imports System.Reflection
Imports Xunit

''' <summary>T2, T3, T15, T19, T20 and T23: instances, refresh, the tree panel, the window menu and exit.</summary>
Public Class InstanceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own server, with its own instance name and ports.
    ''' </summary>
    Private ReadOnly Server As New SqlServerStandIn

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        ' Forms are closed before the server is disposed.
        Server.Dispose()
    End Sub

    ''' <summary>
    ''' Reads back the settings file that frmMain writes on close. prm is typed Object for the call
    ''' and cast back afterwards.
    ''' </summary>
    Private Shared Function ReadSettings() As HSqlTool.SettingParam
        Dim prm As Object = New HSqlTool.SettingParam
        Jaltazo.HSerialize.Deserialize(prm, HSqlTool.SettingParam.XML_FILENAME)
        Return CType(prm, HSqlTool.SettingParam)
    End Function

    <Fact>
    Public Sub AddInstance_FromServerListIntoFirstFreeSlot()
        ' Points the instance lookup at this server's browser port, so the dialog lists only
        ' Server's instance.
        Environment.SetEnvironmentVariable("SQLSTUB_BROWSER_PORT", CStr(Server.BrowserPort))
        Dim listed As New List(Of String)
        Dim frm As HSqlTool.frmMain
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                          Dim dlg As HSqlTool.AddInstanceDialog = CType(f, HSqlTool.AddInstanceDialog)
                                                          ' The list fills in after the dialog opens, so the
                                                          ' callback pumps messages until an item shows before
                                                          ' reading and choosing it.
                                                          PumpUntil(Function() dlg.InstanceList.Items.Count > 0)
                                                          listed.AddRange(dlg.InstanceList.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                                                          dlg.InstanceList.SelectedIndex = 0
                                                          dlg.btnOk.PerformClick()
                                                      End Sub)
            ' No instance is registered, so the add-instance dialog opens by itself.
            frm = OpenMain({})
            ' The tree is built once the dialog returns; pump until the root node exists.
            PumpUntil(Function() frm.tv.Nodes.Count > 0)
        End Using
        Assert.Equal({Server.InstanceName}, listed.ToArray())
        Dim instance As TreeNode = frm.tv.Nodes(0).Nodes(0)
        ' The instance name is shown, and later saved, in upper case, whatever case the server
        ' reports.
        Assert.Equal(Server.InstanceName.ToUpper(), instance.Text)
        ' Double-clicking the instance loads its databases as child nodes.
        DoubleClick(frm, instance)
        Assert.Contains("master", Names(instance))
        ' Closing the main form saves the settings; the chosen instance lands in slot 0, the first
        ' free one.
        frm.Close()
        Dim saved As HSqlTool.SettingParam = ReadSettings()
        Assert.True(saved.Instance(0).Enable)
        Assert.Equal(Server.InstanceName.ToUpper(), saved.Instance(0).InstanceName)
    End Sub

    <Fact>
    Public Sub DeleteInstance_DisablesEverySlotOfThatName()
        ' Three slots, with ONE in slots 0 and 2.
        Dim frm As HSqlTool.frmMain = OpenMain({"ONE", "TWO", "ONE"})
        Dim one As TreeNode = frm.tv.Nodes(0).Nodes(0)
        Using answerer As New DialogAnswerer(DialogResult.Yes)
            Choose(frm, one, frm.mnuDbDeleteInstance)
            ' Seen.Single proves exactly one message box was shown, and it names the instance.
            Assert.Contains("インスタンス [ONE] を削除してもよろしいですか？", answerer.Seen.Single())
        End Using
        ' The tree loses only the node that was chosen, leaving TWO and the second ONE. In the
        ' settings, each slot named ONE is disabled and TWO's slot is untouched.
        Assert.Equal({"TWO", "ONE"}, Names(frm.tv.Nodes(0)))
        Assert.False(HSqlTool.mdlMain.SetPrm.Instance(0).Enable)
        Assert.True(HSqlTool.mdlMain.SetPrm.Instance(1).Enable)
        Assert.False(HSqlTool.mdlMain.SetPrm.Instance(2).Enable)
    End Sub

    <Fact>
    Public Sub Refresh_ReloadsTheParentNode()
        Dim frm As HSqlTool.frmMain = OpenMain({Server.InstanceName})
        Dim instance As TreeNode = frm.tv.Nodes(0).Nodes(0)
        DoubleClick(frm, instance)
        ' The database is made directly on the server, so only a refresh can show it.
        Server.Execute("master", "CREATE DATABASE [Added]")
        ' Refresh on a database node reloads its parent instance; Added sorts before master.
        Choose(frm, Child(instance, "master"), frm.mnuRefresh)
        Assert.Equal({"Added", "master"}, Names(instance))
        ' On a table its database is reloaded; the root has nothing above it to reload.
        Server.CreateSales()
        Dim sales As TreeNode = OpenDatabase(frm, "Sales")
        Server.Execute("Sales", "CREATE TABLE AddedTable (id int)")
        ' sales.Nodes(0).Nodes(0) is a table under the database's first group, so the refresh
        ' reloads Sales and the new table appears in that group.
        Choose(frm, sales.Nodes(0).Nodes(0), frm.mnuRefresh)
        Assert.Contains("AddedTable", Names(sales.Nodes(0)))
        ' Refresh on the root must simply not fail.
        Choose(frm, frm.tv.Nodes(0), frm.mnuRefresh)
    End Sub

    <Fact>
    Public Sub PinAndAutoHide_KeepThePanelWidth()
        Dim frm As HSqlTool.frmMain = OpenMain({"ONE"})
        frm.PanelTree.Width = 260
        ' The splitter's protected OnSplitterMoved is called by reflection to act as a drag ending
        ' at 260, which stores the width in WinPrm.
        GetType(Splitter).GetMethod("OnSplitterMoved", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.Splitter, New Object() {New SplitterEventArgs(0, 0, 260, 0)})
        Assert.Equal(260, HSqlTool.mdlMain.WinPrm.LastPanelTreeWidth)

        ' Unpinning shrinks the panel to the pin button's width and hides the tab menu.
        frm.btnPin.PerformClick()
        Assert.False(HSqlTool.mdlMain.WinPrm.PanelTreePin)
        Assert.Equal(frm.btnPin.Width, frm.PanelTree.Width)
        Assert.False(frm.tabMenu.Visible)

        ' Unpinned, the panel opens when the pointer enters it and closes once the pointer is away.
        GetType(Control).GetMethod("OnMouseEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.PanelTree, New Object() {EventArgs.Empty})
        Assert.Equal(260, frm.PanelTree.Width)
        ' The pointer is moved near the form's bottom-right corner, away from the panel.
        ' Collapsing happens later, so the test pumps for up to 3000 ms.
        Cursor.Position = frm.PointToScreen(New Point(frm.ClientSize.Width - 5, frm.ClientSize.Height - 5))
        Assert.True(PumpUntil(Function() frm.PanelTree.Width = frm.btnPin.Width, 3000))

        ' Pinning again restores the stored width at once.
        frm.btnPin.PerformClick()
        Assert.True(HSqlTool.mdlMain.WinPrm.PanelTreePin)
        Assert.Equal(260, frm.PanelTree.Width)

        frm.Close()
        ' A new main form reads the saved width, so 260 survives the close.
        Dim frm2 As HSqlTool.frmMain = OpenMain({"ONE"})
        Assert.Equal(260, frm2.PanelTree.Width)
    End Sub

    <Fact>
    Public Sub WindowMenu_LaysOutAndClosesChildren()
        Dim frm As HSqlTool.frmMain = OpenMain({"ONE"})
        Dim a As New HSqlTool.DisplayTextForm
        Dim b As New HSqlTool.DisplayTextForm
        a.ShowForm(frm)
        b.ShowForm(frm)
        Application.DoEvents()
        ' Tile vertical puts the two children side by side (same top), tile horizontal stacks them
        ' (same left), and cascade offsets both.
        frm.mnuWindowTileVertical.PerformClick()
        Assert.NotEqual(a.Left, b.Left)
        Assert.Equal(a.Top, b.Top)
        frm.mnuWindowTileHorizontal.PerformClick()
        Assert.Equal(a.Left, b.Left)
        Assert.NotEqual(a.Top, b.Top)
        frm.mnuWindowCascade.PerformClick()
        Assert.NotEqual(a.Left, b.Left)
        Assert.NotEqual(a.Top, b.Top)
        frm.mnuWindowCloseAll.PerformClick()
        Assert.Empty(frm.MdiChildren)
    End Sub

    <Fact>
    Public Sub Exit_AsksOnlyWhileChildrenAreOpen_AndSavesSettings()
        Dim frm As HSqlTool.frmMain = OpenMain({"ONE"})
        Dim child As New HSqlTool.DisplayTextForm
        child.ShowForm(frm)
        ' With a child open, Exit asks first; Cancel keeps the main form open.
        Using answerer As New DialogAnswerer(DialogResult.Cancel)
            frm.mnuFileExit.PerformClick()
            Assert.Contains("終了してよろしいですか？", answerer.Seen.Single())
        End Using
        Assert.True(frm.Visible)
        child.Close()
        ' Changed straight in SetPrm, so the value read back below shows that Exit saved the
        ' current settings.
        HSqlTool.mdlMain.SetPrm.Instance(1).Enable = True
        HSqlTool.mdlMain.SetPrm.Instance(1).InstanceName = "TWO"
        Using answerer As New DialogAnswerer(DialogResult.Cancel)
            frm.mnuFileExit.PerformClick()
            ' With no child open, Exit closes without asking.
            Assert.Empty(answerer.Seen)
        End Using
        Assert.True(frm.IsDisposed)
        Assert.Equal("TWO", ReadSettings().Instance(1).InstanceName)
    End Sub
End Class
