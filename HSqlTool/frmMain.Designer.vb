Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpSysInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTool As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolOption As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileMenu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDBBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDBRestore As System.Windows.Forms.MenuItem
    Friend WithEvents TimerAfterLoad As System.Windows.Forms.Timer
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents btnPin As System.Windows.Forms.Button
    Friend WithEvents tabMenu As System.Windows.Forms.TabControl
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents tbpMenu As System.Windows.Forms.TabPage
    Friend WithEvents ImageListMenu As System.Windows.Forms.ImageList
    Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents imgPin As System.Windows.Forms.ImageList
    Friend WithEvents TimerMain As System.Windows.Forms.Timer
    Friend WithEvents mnuHelpVersion As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents mnuWindowTileVertical As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowTileHorizontal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.MenuItem
    Friend WithEvents cmnDb As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDbBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbRestore As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbDetach As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbAttach As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbTableSchema As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowCloseAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTblSelectCmd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbAddInstance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDbDeleteInstance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTblDisplaySchema As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTblDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTblDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRootTblList As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStoredExecute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRootDbList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRootDbInfo As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileMenu = New System.Windows.Forms.MenuItem
        Me.mnuFileDB = New System.Windows.Forms.MenuItem
        Me.mnuFileDBBackup = New System.Windows.Forms.MenuItem
        Me.mnuFileDBRestore = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuTool = New System.Windows.Forms.MenuItem
        Me.mnuToolOption = New System.Windows.Forms.MenuItem
        Me.mnuWindow = New System.Windows.Forms.MenuItem
        Me.mnuWindowTileVertical = New System.Windows.Forms.MenuItem
        Me.mnuWindowTileHorizontal = New System.Windows.Forms.MenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.MenuItem
        Me.mnuWindowCloseAll = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpSysInfo = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuHelpVersion = New System.Windows.Forms.MenuItem
        Me.TimerAfterLoad = New System.Windows.Forms.Timer(Me.components)
        Me.PanelTree = New System.Windows.Forms.Panel
        Me.tabMenu = New System.Windows.Forms.TabControl
        Me.tbpMenu = New System.Windows.Forms.TabPage
        Me.tv = New System.Windows.Forms.TreeView
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelTop = New System.Windows.Forms.Panel
        Me.btnPin = New System.Windows.Forms.Button
        Me.imgPin = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter = New System.Windows.Forms.Splitter
        Me.TimerMain = New System.Windows.Forms.Timer(Me.components)
        Me.cmnDb = New System.Windows.Forms.ContextMenu
        Me.mnuDbAddInstance = New System.Windows.Forms.MenuItem
        Me.mnuDbDeleteInstance = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuDbBackup = New System.Windows.Forms.MenuItem
        Me.mnuDbRestore = New System.Windows.Forms.MenuItem
        Me.mnuDbDelete = New System.Windows.Forms.MenuItem
        Me.mnuDbDetach = New System.Windows.Forms.MenuItem
        Me.mnuDbAttach = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuRootDbList = New System.Windows.Forms.MenuItem
        Me.mnuRootTblList = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuTblDisplay = New System.Windows.Forms.MenuItem
        Me.mnuTblDisplaySchema = New System.Windows.Forms.MenuItem
        Me.mnuTblSelectCmd = New System.Windows.Forms.MenuItem
        Me.mnuTblDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuViewDisplay = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuStoredExecute = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuDbTableSchema = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuRootDbInfo = New System.Windows.Forms.MenuItem
        Me.PanelTree.SuspendLayout()
        Me.tabMenu.SuspendLayout()
        Me.tbpMenu.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTool, Me.mnuWindow, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileMenu, Me.mnuFileDB, Me.mnuFileExit})
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileMenu
        '
        Me.mnuFileMenu.Index = 0
        Me.mnuFileMenu.Text = "メインメニュー"
        Me.mnuFileMenu.Visible = False
        '
        'mnuFileDB
        '
        Me.mnuFileDB.Enabled = False
        Me.mnuFileDB.Index = 1
        Me.mnuFileDB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileDBBackup, Me.mnuFileDBRestore})
        Me.mnuFileDB.Text = "データベース"
        Me.mnuFileDB.Visible = False
        '
        'mnuFileDBBackup
        '
        Me.mnuFileDBBackup.Index = 0
        Me.mnuFileDBBackup.Text = "データベースのバックアップ"
        '
        'mnuFileDBRestore
        '
        Me.mnuFileDBRestore.Index = 1
        Me.mnuFileDBRestore.Text = "データベースの復元(リストア)"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 2
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'mnuTool
        '
        Me.mnuTool.Index = 1
        Me.mnuTool.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolOption})
        Me.mnuTool.Text = "ツール(&T)"
        Me.mnuTool.Visible = False
        '
        'mnuToolOption
        '
        Me.mnuToolOption.Index = 0
        Me.mnuToolOption.Text = "オプション(&O)"
        '
        'mnuWindow
        '
        Me.mnuWindow.Index = 2
        Me.mnuWindow.MdiList = True
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWindowTileVertical, Me.mnuWindowTileHorizontal, Me.mnuWindowCascade, Me.mnuWindowCloseAll})
        Me.mnuWindow.Text = "ウィンドウ(&W)"
        '
        'mnuWindowTileVertical
        '
        Me.mnuWindowTileVertical.Index = 0
        Me.mnuWindowTileVertical.Text = "垂直に並べて表示"
        '
        'mnuWindowTileHorizontal
        '
        Me.mnuWindowTileHorizontal.Index = 1
        Me.mnuWindowTileHorizontal.Text = "水平に並べて表示"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Index = 2
        Me.mnuWindowCascade.Text = "重ねて表示"
        '
        'mnuWindowCloseAll
        '
        Me.mnuWindowCloseAll.Index = 3
        Me.mnuWindowCloseAll.Text = "すべて閉じる"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpSysInfo, Me.MenuItem1, Me.mnuHelpVersion})
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpSysInfo
        '
        Me.mnuHelpSysInfo.Index = 0
        Me.mnuHelpSysInfo.Text = "システム情報..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'mnuHelpVersion
        '
        Me.mnuHelpVersion.Index = 2
        Me.mnuHelpVersion.Text = "バージョン情報..."
        '
        'TimerAfterLoad
        '
        Me.TimerAfterLoad.Interval = 10
        '
        'PanelTree
        '
        Me.PanelTree.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTree.Controls.Add(Me.tabMenu)
        Me.PanelTree.Controls.Add(Me.PanelTop)
        Me.PanelTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelTree.Location = New System.Drawing.Point(0, 0)
        Me.PanelTree.Name = "PanelTree"
        Me.PanelTree.Size = New System.Drawing.Size(208, 713)
        Me.PanelTree.TabIndex = 1
        '
        'tabMenu
        '
        Me.tabMenu.Controls.Add(Me.tbpMenu)
        Me.tabMenu.Location = New System.Drawing.Point(0, 76)
        Me.tabMenu.Name = "tabMenu"
        Me.tabMenu.SelectedIndex = 0
        Me.tabMenu.Size = New System.Drawing.Size(156, 424)
        Me.tabMenu.TabIndex = 1
        '
        'tbpMenu
        '
        Me.tbpMenu.BackColor = System.Drawing.SystemColors.Control
        Me.tbpMenu.Controls.Add(Me.tv)
        Me.tbpMenu.Location = New System.Drawing.Point(4, 21)
        Me.tbpMenu.Name = "tbpMenu"
        Me.tbpMenu.Size = New System.Drawing.Size(148, 399)
        Me.tbpMenu.TabIndex = 0
        Me.tbpMenu.Text = "メニュー"
        '
        'tv
        '
        Me.tv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv.ImageList = Me.ImageList
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.Size = New System.Drawing.Size(148, 399)
        Me.tv.TabIndex = 0
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelTop
        '
        Me.PanelTop.BackColor = System.Drawing.Color.LightBlue
        Me.PanelTop.Controls.Add(Me.btnPin)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(208, 20)
        Me.PanelTop.TabIndex = 0
        '
        'btnPin
        '
        Me.btnPin.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnPin.ImageIndex = 0
        Me.btnPin.ImageList = Me.imgPin
        Me.btnPin.Location = New System.Drawing.Point(188, 0)
        Me.btnPin.Name = "btnPin"
        Me.btnPin.Size = New System.Drawing.Size(20, 20)
        Me.btnPin.TabIndex = 0
        '
        'imgPin
        '
        Me.imgPin.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imgPin.ImageSize = New System.Drawing.Size(19, 19)
        Me.imgPin.ImageStream = CType(resources.GetObject("imgPin.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgPin.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListMenu
        '
        Me.ImageListMenu.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageListMenu.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageListMenu.ImageStream = CType(resources.GetObject("ImageListMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMenu.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter
        '
        Me.Splitter.Location = New System.Drawing.Point(208, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(4, 713)
        Me.Splitter.TabIndex = 2
        Me.Splitter.TabStop = False
        '
        'TimerMain
        '
        Me.TimerMain.Interval = 500
        '
        'cmnDb
        '
        Me.cmnDb.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDbAddInstance, Me.mnuDbDeleteInstance, Me.mnuRootDbList, Me.mnuRootDbInfo, Me.MenuItem2, Me.mnuDbBackup, Me.mnuDbRestore, Me.mnuDbDelete, Me.mnuDbDetach, Me.mnuDbAttach, Me.MenuItem5, Me.mnuRootTblList, Me.MenuItem7, Me.mnuTblDisplay, Me.mnuTblDisplaySchema, Me.mnuTblSelectCmd, Me.mnuTblDelete, Me.MenuItem3, Me.mnuViewDisplay, Me.MenuItem4, Me.mnuStoredExecute, Me.MenuItem8, Me.mnuDbTableSchema, Me.mnuRefresh})
        '
        'mnuDbAddInstance
        '
        Me.mnuDbAddInstance.Index = 0
        Me.mnuDbAddInstance.Text = "新しいインスタンスを追加"
        '
        'mnuDbDeleteInstance
        '
        Me.mnuDbDeleteInstance.Index = 1
        Me.mnuDbDeleteInstance.Text = "インスタンスの削除"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'mnuDbBackup
        '
        Me.mnuDbBackup.Index = 5
        Me.mnuDbBackup.Text = "データベースのバックアップ"
        '
        'mnuDbRestore
        '
        Me.mnuDbRestore.Index = 6
        Me.mnuDbRestore.Text = "データベースのリストア(復元)"
        '
        'mnuDbDelete
        '
        Me.mnuDbDelete.Index = 7
        Me.mnuDbDelete.Text = "データベースの削除"
        '
        'mnuDbDetach
        '
        Me.mnuDbDetach.Index = 8
        Me.mnuDbDetach.Text = "デタッチ"
        Me.mnuDbDetach.Visible = False
        '
        'mnuDbAttach
        '
        Me.mnuDbAttach.Index = 9
        Me.mnuDbAttach.Text = "アタッチ"
        Me.mnuDbAttach.Visible = False
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 10
        Me.MenuItem5.Text = "-"
        '
        'mnuRootDbList
        '
        Me.mnuRootDbList.Index = 2
        Me.mnuRootDbList.Text = "データベースの一覧を取得"
        '
        'mnuRootTblList
        '
        Me.mnuRootTblList.Index = 11
        Me.mnuRootTblList.Text = "テーブルの一覧を取得"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 12
        Me.MenuItem7.Text = "-"
        '
        'mnuTblDisplay
        '
        Me.mnuTblDisplay.Index = 13
        Me.mnuTblDisplay.Text = "テーブルからデータを取得"
        '
        'mnuTblDisplaySchema
        '
        Me.mnuTblDisplaySchema.Index = 14
        Me.mnuTblDisplaySchema.Text = "テーブルのデザイン"
        '
        'mnuTblSelectCmd
        '
        Me.mnuTblSelectCmd.Index = 15
        Me.mnuTblSelectCmd.Text = "SELECT文の実行"
        '
        'mnuTblDelete
        '
        Me.mnuTblDelete.Index = 16
        Me.mnuTblDelete.Text = "テーブルの削除"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 17
        Me.MenuItem3.Text = "-"
        '
        'mnuViewDisplay
        '
        Me.mnuViewDisplay.Index = 18
        Me.mnuViewDisplay.Text = "ビューからデータを取得"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 19
        Me.MenuItem4.Text = "-"
        '
        'mnuStoredExecute
        '
        Me.mnuStoredExecute.Index = 20
        Me.mnuStoredExecute.Text = "ストアドプロシージャの実行"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 21
        Me.MenuItem8.Text = "-"
        '
        'mnuDbTableSchema
        '
        Me.mnuDbTableSchema.Enabled = False
        Me.mnuDbTableSchema.Index = 22
        Me.mnuDbTableSchema.Text = "DB情報保存(TABLEスキーマ)"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 23
        Me.mnuRefresh.Text = "最新の情報に更新"
        '
        'mnuRootDbInfo
        '
        Me.mnuRootDbInfo.Index = 3
        Me.mnuRootDbInfo.Text = "データベース情報を取得"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(1016, 713)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.PanelTree)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PanelTree.ResumeLayout(False)
        Me.tabMenu.ResumeLayout(False)
        Me.tbpMenu.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
