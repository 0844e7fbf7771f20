<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SBackupFolderForm
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtBackupPath As Jaltazo.HTextBox
    Friend WithEvents txtBackupFile As Jaltazo.HTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnBackupPath As System.Windows.Forms.Button
    
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    	Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SBackupFolderForm))
    	Me.Label1 = New System.Windows.Forms.Label
    	Me.txtBackupPath = New Jaltazo.HTextBox
    	Me.btnBackupPath = New System.Windows.Forms.Button
    	Me.txtBackupFile = New Jaltazo.HTextBox
    	Me.Label2 = New System.Windows.Forms.Label
    	Me.SuspendLayout()
    	'
    	'btnCancel
    	'
    	Me.btnCancel.BackColor = System.Drawing.Color.Transparent
    	Me.btnCancel.Location = New System.Drawing.Point(448, 102)
    	Me.btnCancel.Name = "btnCancel"
    	'
    	'btnOk
    	'
    	Me.btnOk.BackColor = System.Drawing.Color.Transparent
    	Me.btnOk.Location = New System.Drawing.Point(364, 102)
    	Me.btnOk.Name = "btnOk"
    	'
    	'Label1
    	'
    	Me.Label1.AutoSize = true
    	Me.Label1.Location = New System.Drawing.Point(12, 16)
    	Me.Label1.Name = "Label1"
    	Me.Label1.Size = New System.Drawing.Size(104, 15)
    	Me.Label1.TabIndex = 2
    	Me.Label1.Text = "バックアップ先フォルダ"
    	'
    	'txtBackupPath
    	'
    	Me.txtBackupPath.AutoWidth = false
    	Me.txtBackupPath.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!)
    	Me.txtBackupPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
    	Me.txtBackupPath.InputType = Jaltazo.HControls.InputTypes.NoControl
    	Me.txtBackupPath.Location = New System.Drawing.Point(12, 36)
    	Me.txtBackupPath.MaxByteLength = -1
    	Me.txtBackupPath.Name = "txtBackupPath"
    	Me.txtBackupPath.SelectedBackColor = System.Drawing.Color.LightBlue
    	Me.txtBackupPath.Size = New System.Drawing.Size(424, 19)
    	Me.txtBackupPath.TabIndex = 3
    	Me.txtBackupPath.Text = ""
    	Me.txtBackupPath.Value = Nothing
    	'
    	'btnBackupPath
    	'
    	Me.btnBackupPath.Location = New System.Drawing.Point(444, 36)
    	Me.btnBackupPath.Name = "btnBackupPath"
    	Me.btnBackupPath.TabIndex = 4
    	Me.btnBackupPath.Text = "参照"
    	'
    	'txtBackupFile
    	'
    	Me.txtBackupFile.AutoWidth = false
    	Me.txtBackupFile.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!)
    	Me.txtBackupFile.ImeMode = System.Windows.Forms.ImeMode.NoControl
    	Me.txtBackupFile.InputType = Jaltazo.HControls.InputTypes.NoControl
    	Me.txtBackupFile.Location = New System.Drawing.Point(12, 84)
    	Me.txtBackupFile.MaxByteLength = -1
    	Me.txtBackupFile.Name = "txtBackupFile"
    	Me.txtBackupFile.SelectedBackColor = System.Drawing.Color.LightBlue
    	Me.txtBackupFile.Size = New System.Drawing.Size(252, 19)
    	Me.txtBackupFile.TabIndex = 5
    	Me.txtBackupFile.Text = ""
    	Me.txtBackupFile.Value = Nothing
    	'
    	'Label2
    	'
    	Me.Label2.AutoSize = true
    	Me.Label2.Location = New System.Drawing.Point(16, 68)
    	Me.Label2.Name = "Label2"
    	Me.Label2.Size = New System.Drawing.Size(103, 15)
    	Me.Label2.TabIndex = 6
    	Me.Label2.Text = "バックアップファイル名"
    	'
    	'SBackupFolderForm
    	'
    	Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    	Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"),System.Drawing.Image)
    	Me.ClientSize = New System.Drawing.Size(530, 132)
    	Me.Controls.Add(Me.Label2)
    	Me.Controls.Add(Me.txtBackupFile)
    	Me.Controls.Add(Me.btnBackupPath)
    	Me.Controls.Add(Me.txtBackupPath)
    	Me.Controls.Add(Me.Label1)
    	Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    	Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    	Me.Name = "SBackupFolderForm"
    	Me.ShowInTaskbar = true
    	Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    	Me.Text = "バックアップ"
    	Me.Controls.SetChildIndex(Me.Label1, 0)
    	Me.Controls.SetChildIndex(Me.txtBackupPath, 0)
    	Me.Controls.SetChildIndex(Me.btnBackupPath, 0)
    	Me.Controls.SetChildIndex(Me.btnCancel, 0)
    	Me.Controls.SetChildIndex(Me.btnOk, 0)
    	Me.Controls.SetChildIndex(Me.txtBackupFile, 0)
    	Me.Controls.SetChildIndex(Me.Label2, 0)
    	Me.ResumeLayout(false)

End Sub
End Class
