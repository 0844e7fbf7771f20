<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetDbNameForm
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtDbName As Jaltazo.HTextBox
    Friend WithEvents txtLogName As Jaltazo.HTextBox
    Friend WithEvents txtDbPath As Jaltazo.HTextBox
    Friend WithEvents txtLogPath As Jaltazo.HTextBox
    Friend WithEvents txtDbFilename As Jaltazo.HTextBox
    Friend WithEvents txtLogFilename As Jaltazo.HTextBox
    Friend WithEvents btnSetSqlPath As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseName As Jaltazo.HTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SetDbNameForm))
        Me.txtDbName = New Jaltazo.HTextBox
        Me.txtLogName = New Jaltazo.HTextBox
        Me.txtDbPath = New Jaltazo.HTextBox
        Me.txtLogPath = New Jaltazo.HTextBox
        Me.txtDbFilename = New Jaltazo.HTextBox
        Me.txtLogFilename = New Jaltazo.HTextBox
        Me.btnSetSqlPath = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDatabaseName = New Jaltazo.HTextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Location = New System.Drawing.Point(452, 178)
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Location = New System.Drawing.Point(368, 178)
        Me.btnOk.Name = "btnOk"
        '
        'txtDbName
        '
        Me.txtDbName.Location = New System.Drawing.Point(16, 92)
        Me.txtDbName.Name = "txtDbName"
        Me.txtDbName.ReadOnly = True
        Me.txtDbName.Size = New System.Drawing.Size(108, 19)
        Me.txtDbName.TabIndex = 2
        Me.txtDbName.Text = ""
        '
        'txtLogName
        '
        Me.txtLogName.Location = New System.Drawing.Point(16, 116)
        Me.txtLogName.Name = "txtLogName"
        Me.txtLogName.ReadOnly = True
        Me.txtLogName.Size = New System.Drawing.Size(108, 19)
        Me.txtLogName.TabIndex = 3
        Me.txtLogName.Text = ""
        '
        'txtDbPath
        '
        Me.txtDbPath.Location = New System.Drawing.Point(128, 92)
        Me.txtDbPath.Name = "txtDbPath"
        Me.txtDbPath.Size = New System.Drawing.Size(252, 19)
        Me.txtDbPath.TabIndex = 4
        Me.txtDbPath.Text = ""
        '
        'txtLogPath
        '
        Me.txtLogPath.Location = New System.Drawing.Point(128, 116)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Size = New System.Drawing.Size(252, 19)
        Me.txtLogPath.TabIndex = 5
        Me.txtLogPath.Text = ""
        '
        'txtDbFilename
        '
        Me.txtDbFilename.Location = New System.Drawing.Point(384, 92)
        Me.txtDbFilename.Name = "txtDbFilename"
        Me.txtDbFilename.ReadOnly = True
        Me.txtDbFilename.Size = New System.Drawing.Size(140, 19)
        Me.txtDbFilename.TabIndex = 6
        Me.txtDbFilename.Text = ""
        '
        'txtLogFilename
        '
        Me.txtLogFilename.Location = New System.Drawing.Point(384, 116)
        Me.txtLogFilename.Name = "txtLogFilename"
        Me.txtLogFilename.ReadOnly = True
        Me.txtLogFilename.Size = New System.Drawing.Size(140, 19)
        Me.txtLogFilename.TabIndex = 7
        Me.txtLogFilename.Text = ""
        '
        'btnSetSqlPath
        '
        Me.btnSetSqlPath.Location = New System.Drawing.Point(132, 140)
        Me.btnSetSqlPath.Name = "btnSetSqlPath"
        Me.btnSetSqlPath.Size = New System.Drawing.Size(196, 23)
        Me.btnSetSqlPath.TabIndex = 8
        Me.btnSetSqlPath.Text = "現在のインスタンスのパスを設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 15)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "論理ファイル名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(128, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 15)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "物理ファイル名の場所"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(384, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 15)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "物理ファイル名"
        '
        'txtDatabaseName
        '
        Me.txtDatabaseName.Location = New System.Drawing.Point(100, 12)
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.ReadOnly = True
        Me.txtDatabaseName.Size = New System.Drawing.Size(140, 19)
        Me.txtDatabaseName.TabIndex = 12
        Me.txtDatabaseName.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 15)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "データベース名"
        '
        'SetDbNameForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(534, 208)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSetSqlPath)
        Me.Controls.Add(Me.txtLogFilename)
        Me.Controls.Add(Me.txtDbFilename)
        Me.Controls.Add(Me.txtLogPath)
        Me.Controls.Add(Me.txtDbPath)
        Me.Controls.Add(Me.txtLogName)
        Me.Controls.Add(Me.txtDbName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SetDbNameForm"
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "復元先オプション"
        Me.Controls.SetChildIndex(Me.txtDbName, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.txtLogName, 0)
        Me.Controls.SetChildIndex(Me.txtDbPath, 0)
        Me.Controls.SetChildIndex(Me.txtLogPath, 0)
        Me.Controls.SetChildIndex(Me.txtDbFilename, 0)
        Me.Controls.SetChildIndex(Me.txtLogFilename, 0)
        Me.Controls.SetChildIndex(Me.btnSetSqlPath, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.txtDatabaseName, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
