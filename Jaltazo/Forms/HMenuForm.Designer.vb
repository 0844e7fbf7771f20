Namespace Forms
Partial Public Class HMenuForm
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

  Friend WithEvents lvwMenu As System.Windows.Forms.ListView
  '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lvwMenu = New System.Windows.Forms.ListView()
    Me.SuspendLayout()
    '
    'lvwMenu
    '
    Me.lvwMenu.Alignment = System.Windows.Forms.ListViewAlignment.Default
    Me.lvwMenu.AllowColumnReorder = True
    Me.lvwMenu.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
          Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lvwMenu.AutoArrange = False
    Me.lvwMenu.BackColor = System.Drawing.Color.LightGoldenrodYellow
    Me.lvwMenu.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.lvwMenu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lvwMenu.ForeColor = System.Drawing.Color.Black
    Me.lvwMenu.HoverSelection = True
    Me.lvwMenu.Location = New System.Drawing.Point(8, 8)
    Me.lvwMenu.MultiSelect = False
    Me.lvwMenu.Name = "lvwMenu"
    Me.lvwMenu.Size = New System.Drawing.Size(760, 404)
    Me.lvwMenu.TabIndex = 1
    '
    'HMenuForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.ClientSize = New System.Drawing.Size(776, 494)
    Me.Controls.Add(Me.lvwMenu)
    Me.Name = "HMenuForm"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
