Option Strict On
Option Explicit On
Partial Public Class OptionDialog
    Inherits Jaltazo.Forms.Dialog.HOptionDialog

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbcMain As Jaltazo.HTabControl
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないで下さい。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OptionDialog))
        Me.tbcMain = New Jaltazo.HTabControl
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Location = New System.Drawing.Point(424, 322)
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.Location = New System.Drawing.Point(340, 322)
        Me.btnOk.Name = "btnOk"
        '
        'tbcMain
        '
        Me.tbcMain.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tbcMain.Location = New System.Drawing.Point(4, 4)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(500, 308)
        Me.tbcMain.TabIndex = 2
        '
        'OptionDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(506, 352)
        Me.Controls.Add(Me.tbcMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "OptionDialog"
        Me.Text = "オプション設定"
        Me.Controls.SetChildIndex(Me.tbcMain, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
