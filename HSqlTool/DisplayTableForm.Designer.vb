<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayTableForm

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '注意: Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Public WithEvents GridView As Jaltazo.HDataGrid
    Friend WithEvents mnuFilterSelect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilterNotSelect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilterSearch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnAllFilter As System.Windows.Forms.MenuItem
    Friend WithEvents cmnFilter As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuFilterInput As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DisplayTableForm))
        Me.GridView = New Jaltazo.HDataGrid()
        Me.cmnFilter = New System.Windows.Forms.ContextMenu()
        Me.mnuFilterSelect = New System.Windows.Forms.MenuItem()
        Me.mnuFilterNotSelect = New System.Windows.Forms.MenuItem()
        Me.mnuFilterSearch = New System.Windows.Forms.MenuItem()
        Me.mnuFilterInput = New System.Windows.Forms.MenuItem()
        Me.mnuUnAllFilter = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FunctionKey
        '
        Me.FunctionKey.Name = "FunctionKey"
        '
        'StatusBar
        '
        Me.StatusBar.Name = "StatusBar"
        '
        'GridView
        '
        Me.GridView.AlternatingBackColor = System.Drawing.Color.LightBlue
        Me.GridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridView.BackgroundColor = System.Drawing.Color.Gainsboro
        Me.GridView.CaptionBackColor = System.Drawing.Color.LightGray
        Me.GridView.ContextMenu = Me.cmnFilter
        Me.GridView.DataMember = ""
        Me.GridView.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.GridView.Location = New System.Drawing.Point(12, 60)
        Me.GridView.Name = "GridView"
        Me.GridView.SelectionBackColor = System.Drawing.Color.RoyalBlue
        Me.GridView.Size = New System.Drawing.Size(812, 468)
        Me.GridView.TabDirection = Jaltazo.HDataGrid.TabDirections.Horizontal
        Me.GridView.TabIndex = 3
        '
        'cmnFilter
        '
        Me.cmnFilter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFilterSelect, Me.mnuFilterNotSelect, Me.MenuItem1, Me.mnuFilterSearch, Me.mnuFilterInput, Me.MenuItem2, Me.mnuUnAllFilter})
        '
        'mnuFilterSelect
        '
        Me.mnuFilterSelect.Index = 0
        Me.mnuFilterSelect.Text = "選択フィルタ"
        '
        'mnuFilterNotSelect
        '
        Me.mnuFilterNotSelect.Index = 1
        Me.mnuFilterNotSelect.Text = "非選択フィルタ"
        '
        'mnuFilterSearch
        '
        Me.mnuFilterSearch.Index = 3
        Me.mnuFilterSearch.Text = "フィルタ対象..."
        '
        'mnuFilterInput
        '
        Me.mnuFilterInput.Index = 4
        Me.mnuFilterInput.Text = "SELECT文入力..."
        '
        'mnuUnAllFilter
        '
        Me.mnuUnAllFilter.Index = 6
        Me.mnuUnAllFilter.Text = "全フィルタ解除"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'DisplayTableForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(832, 562)
        Me.Controls.Add(Me.GridView)
        Me.Name = "DisplayTableForm"
        Me.Controls.SetChildIndex(Me.GridView, 0)
        Me.Controls.SetChildIndex(Me.StatusBar, 0)
        Me.Controls.SetChildIndex(Me.FunctionKey, 0)
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
