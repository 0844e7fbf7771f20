<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SBackupFileForm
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
    Friend WithEvents btnBackupPath As System.Windows.Forms.Button
    
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    	Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SBackupFileForm))
    	Me.Label1 = New System.Windows.Forms.Label
    	Me.txtBackupPath = New Jaltazo.HTextBox
    	Me.btnBackupPath = New System.Windows.Forms.Button
    	Me.SuspendLayout()
    	'
    	'btnCancel
    	'
    	Me.btnCancel.BackColor = System.Drawing.Color.Transparent
    	Me.btnCancel.Location = New System.Drawing.Point(450, 72)
    	Me.btnCancel.Name = "btnCancel"
    	'
    	'btnOk
    	'
    	Me.btnOk.BackColor = System.Drawing.Color.Transparent
    	Me.btnOk.Location = New System.Drawing.Point(366, 72)
    	Me.btnOk.Name = "btnOk"
    	'
    	'Label1
    	'
    	Me.Label1.AutoSize = true
    	Me.Label1.Location = New System.Drawing.Point(12, 16)
    	Me.Label1.Name = "Label1"
    	Me.Label1.Size = New System.Drawing.Size(69, 15)
    	Me.Label1.TabIndex = 2
    	Me.Label1.Text = "バックアップ先"
    	'
    	'txtBackupPath
    	'
    	Me.txtBackupPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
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
    	Me.btnBackupPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    	Me.btnBackupPath.Location = New System.Drawing.Point(444, 36)
    	Me.btnBackupPath.Name = "btnBackupPath"
    	Me.btnBackupPath.TabIndex = 4
    	Me.btnBackupPath.Text = "参照"
    	'
    	'SBackupFileForm
    	'
    	Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    	Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"),System.Drawing.Image)
    	Me.ClientSize = New System.Drawing.Size(530, 100)
    	Me.Controls.Add(Me.btnBackupPath)
    	Me.Controls.Add(Me.txtBackupPath)
    	Me.Controls.Add(Me.Label1)
    	Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    	Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    	Me.Name = "SBackupFileForm"
    	Me.ShowInTaskbar = true
    	Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    	Me.Text = "バックアップ"
    	Me.Controls.SetChildIndex(Me.Label1, 0)
    	Me.Controls.SetChildIndex(Me.txtBackupPath, 0)
    	Me.Controls.SetChildIndex(Me.btnBackupPath, 0)
    	Me.Controls.SetChildIndex(Me.btnCancel, 0)
    	Me.Controls.SetChildIndex(Me.btnOk, 0)
    	Me.ResumeLayout(false)

End Sub
End Class
