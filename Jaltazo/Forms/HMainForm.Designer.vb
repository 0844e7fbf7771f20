Namespace Forms
Partial Public Class HMainForm
  Inherits System.Windows.Forms.Form

  ' フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
  Overloads Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  ' Windows フォーム デザイナで必要です。
  Private components As System.ComponentModel.IContainer

  Public WithEvents MainMenu As System.Windows.Forms.MainMenu
  Public WithEvents mnuFile As System.Windows.Forms.MenuItem
  'ファイルメニュー
  Public WithEvents mnuFileMenu As System.Windows.Forms.MenuItem
  Public WithEvents MenuItem2 As System.Windows.Forms.MenuItem
  Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
  Public WithEvents mnuTool As System.Windows.Forms.MenuItem
  'オプションメニュー
  Public WithEvents mnuToolOption As System.Windows.Forms.MenuItem
  Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
  Public WithEvents mnuHelpSysInfo As System.Windows.Forms.MenuItem

  '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。 
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.MainMenu = New System.Windows.Forms.MainMenu()
    Me.mnuFile = New System.Windows.Forms.MenuItem()
    Me.mnuFileMenu = New System.Windows.Forms.MenuItem()
    Me.MenuItem2 = New System.Windows.Forms.MenuItem()
    Me.mnuFileExit = New System.Windows.Forms.MenuItem()
    Me.mnuTool = New System.Windows.Forms.MenuItem()
    Me.mnuToolOption = New System.Windows.Forms.MenuItem()
    Me.mnuHelp = New System.Windows.Forms.MenuItem()
    Me.mnuHelpSysInfo = New System.Windows.Forms.MenuItem()
    '
    'MainMenu
    '
    Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTool, Me.mnuHelp})
    '
    'mnuFile
    '
    Me.mnuFile.Index = 0
    Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileMenu, Me.MenuItem2, Me.mnuFileExit})
    Me.mnuFile.Text = "ファイル(&F)"
    '
    'mnuFileMenu
    '
    Me.mnuFileMenu.Index = 0
    Me.mnuFileMenu.Text = "メニュー"
    '
    'MenuItem2
    '
    Me.MenuItem2.Index = 1
    Me.MenuItem2.Text = "-"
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
    '
    'mnuToolOption
    '
    Me.mnuToolOption.Index = 0
    Me.mnuToolOption.Text = "オプション(&O)"
    '
    'mnuHelp
    '
    Me.mnuHelp.Index = 2
    Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpSysInfo})
    Me.mnuHelp.Text = "ヘルプ(&H)"
    '
    'mnuHelpSysInfo
    '
    Me.mnuHelpSysInfo.Index = 0
    Me.mnuHelpSysInfo.Text = "システム情報..."
    '
    'HMainForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.ClientSize = New System.Drawing.Size(756, 542)
    Me.IsMdiContainer = True
    Me.Menu = Me.MainMenu
    Me.Name = "HMainForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "HMainForm"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

  End Sub

End Class
End Namespace
