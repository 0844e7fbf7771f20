Option Strict Off
Option Explicit On
Imports Jaltazo.HControls
Partial Public Class SetRowFilterDialog
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' コンポーネント リストを消去します。
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtFilterValue As Jaltazo.HTextBox
    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使用して変更しないで下さい。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SetRowFilterDialog))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFilterValue = New Jaltazo.HTextBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Location = New System.Drawing.Point(400, 38)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Location = New System.Drawing.Point(316, 38)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "フィルタ用選択文"
        '
        'txtFilterValue
        '
        Me.txtFilterValue.AutoWidth = False
        Me.txtFilterValue.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtFilterValue.InputType = Jaltazo.HControls.InputTypes.NoControl
        Me.txtFilterValue.Location = New System.Drawing.Point(100, 12)
        Me.txtFilterValue.MaxByteLength = -1
        Me.txtFilterValue.Name = "txtFilterValue"
        Me.txtFilterValue.SelectedBackColor = System.Drawing.Color.LightBlue
        Me.txtFilterValue.Size = New System.Drawing.Size(368, 19)
        Me.txtFilterValue.TabIndex = 0
        Me.txtFilterValue.Text = ""
        Me.txtFilterValue.Value = Nothing
        '
        'SetRowFilterDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(482, 68)
        Me.Controls.Add(Me.txtFilterValue)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SetRowFilterDialog"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtFilterValue, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
