<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddInstanceDialog

#Region " Windows フォーム デザイナで生成されたコード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TimerAfterLoad As System.Windows.Forms.Timer

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用しないでください。
    Friend WithEvents InstanceList As Jaltazo.HComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddInstanceDialog))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TimerAfterLoad = New System.Windows.Forms.Timer(Me.components)
        Me.InstanceList = New Jaltazo.HComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Location = New System.Drawing.Point(352, 74)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Location = New System.Drawing.Point(268, 74)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "追加するインスタンス名"
        '
        'TimerAfterLoad
        '
        Me.TimerAfterLoad.Interval = 300
        '
        'InstanceList
        '
        Me.InstanceList.DropDownWithSpaceKey = True
        Me.InstanceList.Location = New System.Drawing.Point(136, 12)
        Me.InstanceList.Name = "InstanceList"
        Me.InstanceList.Size = New System.Drawing.Size(284, 20)
        Me.InstanceList.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(140, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 28)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "追加するインスタンス名を選択してください。一覧にない場合は直接入力してください。"
        '
        'AddInstanceDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(434, 104)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.InstanceList)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddInstanceDialog"
        Me.Text = "インスタンスの追加"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.InstanceList, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
