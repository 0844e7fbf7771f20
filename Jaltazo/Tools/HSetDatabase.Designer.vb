Namespace Tools

Partial Public Class HSetDatabase
    Inherits Jaltazo.Forms.Dialog.HOptionDialog
#Region " Windows フォーム デザイナで生成されたコード "

#Region " デザイナ用メソッド - コード エディタを使って変更しないでください。 "

    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents ibxInstanceName As Jaltazo.Controls.HInputBox
    Friend WithEvents ibxDatabaseName As Jaltazo.Controls.HInputBox
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' デザイナ用メソッド。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HSetDatabase))
        Me.btnTest = New System.Windows.Forms.Button
        Me.ibxInstanceName = New Jaltazo.Controls.HInputBox
        Me.ibxDatabaseName = New Jaltazo.Controls.HInputBox
        Me.SuspendLayout()
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(280, 36)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(104, 24)
        Me.btnTest.TabIndex = 3
        Me.btnTest.Text = "接続テスト"
        '
        'ibxInstanceName
        '
        Me.ibxInstanceName.BackColor = System.Drawing.SystemColors.Control
        Me.ibxInstanceName.InputType = Jaltazo.Forms.InputType.NoControl
        Me.ibxInstanceName.LabelAutoSize = False
        Me.ibxInstanceName.LabelText = "インスタンス名"
        Me.ibxInstanceName.LabelWidth = 100
        Me.ibxInstanceName.Location = New System.Drawing.Point(12, 12)
        Me.ibxInstanceName.Name = "ibxInstanceName"
        Me.ibxInstanceName.Size = New System.Drawing.Size(256, 19)
        Me.ibxInstanceName.TabIndex = 4
        Me.ibxInstanceName.TextAutoSize = False
        Me.ibxInstanceName.TextWidth = 156
        '
        'ibxDatabaseName
        '
        Me.ibxDatabaseName.BackColor = System.Drawing.SystemColors.Control
        Me.ibxDatabaseName.InputType = Jaltazo.Forms.InputType.NoControl
        Me.ibxDatabaseName.LabelAutoSize = False
        Me.ibxDatabaseName.LabelText = "データベース名"
        Me.ibxDatabaseName.LabelWidth = 100
        Me.ibxDatabaseName.Location = New System.Drawing.Point(12, 36)
        Me.ibxDatabaseName.Name = "ibxDatabaseName"
        Me.ibxDatabaseName.Size = New System.Drawing.Size(256, 19)
        Me.ibxDatabaseName.TabIndex = 5
        Me.ibxDatabaseName.TextAutoSize = False
        Me.ibxDatabaseName.TextWidth = 156
        '
        'HSetDatabase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(390, 108)
        Me.Controls.Add(Me.ibxDatabaseName)
        Me.Controls.Add(Me.ibxInstanceName)
        Me.Controls.Add(Me.btnTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "HSetDatabase"
        Me.Text = "データベースの設定"
        Me.Controls.SetChildIndex(Me.btnTest, 0)
        Me.Controls.SetChildIndex(Me.ibxInstanceName, 0)
        Me.Controls.SetChildIndex(Me.ibxDatabaseName, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' コンポーネント後処理
    ''' </summary>
    ''' <remarks>"Dispose" をオーバーライドしてコンポーネントの後処理を実行するコードを用意します。</remarks>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
End Namespace
