<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterValueDialog
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows Form デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FilterValueDialog))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFilterValue = New Jaltazo.HTextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFilterColumn = New Jaltazo.HTextBox
        Me.cboOperator = New Jaltazo.HComboBox
        Me.txtFilterString = New Jaltazo.HTextBox
        Me.TimerAfterLoad = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Location = New System.Drawing.Point(260, 98)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Location = New System.Drawing.Point(344, 98)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "値"
        '
        'txtFilterValue
        '
        Me.txtFilterValue.AutoWidth = False
        Me.txtFilterValue.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtFilterValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtFilterValue.InputType = Jaltazo.HControls.InputTypes.NoControl
        Me.txtFilterValue.Location = New System.Drawing.Point(68, 36)
        Me.txtFilterValue.MaxByteLength = -1
        Me.txtFilterValue.Name = "txtFilterValue"
        Me.txtFilterValue.SelectedBackColor = System.Drawing.Color.LightBlue
        Me.txtFilterValue.Size = New System.Drawing.Size(144, 19)
        Me.txtFilterValue.TabIndex = 0
        Me.txtFilterValue.Text = ""
        Me.txtFilterValue.Value = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "選択列"
        '
        'txtFilterColumn
        '
        Me.txtFilterColumn.AutoWidth = False
        Me.txtFilterColumn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtFilterColumn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtFilterColumn.InputType = Jaltazo.HControls.InputTypes.NoControl
        Me.txtFilterColumn.Location = New System.Drawing.Point(68, 8)
        Me.txtFilterColumn.MaxByteLength = -1
        Me.txtFilterColumn.Name = "txtFilterColumn"
        Me.txtFilterColumn.ReadOnly = True
        Me.txtFilterColumn.SelectedBackColor = System.Drawing.Color.LightBlue
        Me.txtFilterColumn.Size = New System.Drawing.Size(172, 19)
        Me.txtFilterColumn.TabIndex = 5
        Me.txtFilterColumn.TabStop = False
        Me.txtFilterColumn.Text = ""
        Me.txtFilterColumn.Value = Nothing
        '
        'cboOperator
        '
        Me.cboOperator.DropDownWithSpaceKey = True
        Me.cboOperator.Location = New System.Drawing.Point(216, 36)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New System.Drawing.Size(196, 20)
        Me.cboOperator.TabIndex = 6
        '
        'txtFilterString
        '
        Me.txtFilterString.AutoWidth = False
        Me.txtFilterString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtFilterString.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtFilterString.InputType = Jaltazo.HControls.InputTypes.NoControl
        Me.txtFilterString.Location = New System.Drawing.Point(68, 64)
        Me.txtFilterString.MaxByteLength = -1
        Me.txtFilterString.Name = "txtFilterString"
        Me.txtFilterString.ReadOnly = True
        Me.txtFilterString.SelectedBackColor = System.Drawing.Color.LightBlue
        Me.txtFilterString.Size = New System.Drawing.Size(344, 19)
        Me.txtFilterString.TabIndex = 7
        Me.txtFilterString.TabStop = False
        Me.txtFilterString.Text = ""
        Me.txtFilterString.Value = Nothing
        '
        'TimerAfterLoad
        '
        Me.TimerAfterLoad.Interval = 300
        '
        'FilterValueDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(426, 128)
        Me.Controls.Add(Me.txtFilterString)
        Me.Controls.Add(Me.cboOperator)
        Me.Controls.Add(Me.txtFilterColumn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFilterValue)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FilterValueDialog"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtFilterValue, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtFilterColumn, 0)
        Me.Controls.SetChildIndex(Me.cboOperator, 0)
        Me.Controls.SetChildIndex(Me.txtFilterString, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFilterValue As Jaltazo.HTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtFilterColumn As Jaltazo.HTextBox
    Friend WithEvents cboOperator As Jaltazo.HComboBox
    Public WithEvents txtFilterString As Jaltazo.HTextBox
    Friend WithEvents TimerAfterLoad As System.Windows.Forms.Timer
End Class
