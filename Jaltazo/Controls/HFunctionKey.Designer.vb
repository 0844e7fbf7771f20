Namespace Controls
Partial Public Class HFunctionKey
    Inherits System.Windows.Forms.UserControl

    Public WithEvents Key6 As HFunctionKeyButton
    Public WithEvents Key10 As HFunctionKeyButton
    Public WithEvents Key9 As HFunctionKeyButton
    Public WithEvents Key3 As HFunctionKeyButton
    Public WithEvents Key11 As HFunctionKeyButton
    Public WithEvents Key12 As HFunctionKeyButton
    Public WithEvents Key1 As HFunctionKeyButton
    Public WithEvents Key8 As HFunctionKeyButton
    Public WithEvents Key2 As HFunctionKeyButton
    Public WithEvents Key7 As HFunctionKeyButton
    Public WithEvents Key5 As HFunctionKeyButton
    Public WithEvents Key4 As HFunctionKeyButton

    'フォームが dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Key1 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key2 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key3 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key4 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key5 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key6 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key7 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key8 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key9 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key10 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key11 = New Jaltazo.Controls.HFunctionKeyButton
        Me.Key12 = New Jaltazo.Controls.HFunctionKeyButton
        Me.SuspendLayout()
        '
        'Key1
        '
        Me.Key1.BackColor = System.Drawing.Color.White
        Me.Key1.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key1.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key1.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key1.Image = Nothing
        Me.Key1.ImageDisabled = Nothing
        Me.Key1.ImageDown = Nothing
        Me.Key1.ImageHover = Nothing
        Me.Key1.Location = New System.Drawing.Point(24, 0)
        Me.Key1.Name = "Key1"
        Me.Key1.Size = New System.Drawing.Size(64, 36)
        Me.Key1.TabIndex = 0
        Me.Key1.TabStop = False
        Me.Key1.TextShift = Nothing
        Me.Key1.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key1.Title = Nothing
        '
        'Key2
        '
        Me.Key2.BackColor = System.Drawing.Color.White
        Me.Key2.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key2.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key2.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key2.Image = Nothing
        Me.Key2.ImageDisabled = Nothing
        Me.Key2.ImageDown = Nothing
        Me.Key2.ImageHover = Nothing
        Me.Key2.Location = New System.Drawing.Point(84, 0)
        Me.Key2.Name = "Key2"
        Me.Key2.Size = New System.Drawing.Size(64, 36)
        Me.Key2.TabIndex = 1
        Me.Key2.TabStop = False
        Me.Key2.TextShift = Nothing
        Me.Key2.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key2.Title = Nothing
        '
        'Key3
        '
        Me.Key3.BackColor = System.Drawing.Color.White
        Me.Key3.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key3.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key3.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key3.Image = Nothing
        Me.Key3.ImageDisabled = Nothing
        Me.Key3.ImageDown = Nothing
        Me.Key3.ImageHover = Nothing
        Me.Key3.Location = New System.Drawing.Point(144, 0)
        Me.Key3.Name = "Key3"
        Me.Key3.Size = New System.Drawing.Size(64, 36)
        Me.Key3.TabIndex = 2
        Me.Key3.TabStop = False
        Me.Key3.TextShift = Nothing
        Me.Key3.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key3.Title = Nothing
        '
        'Key4
        '
        Me.Key4.BackColor = System.Drawing.Color.White
        Me.Key4.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key4.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key4.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key4.Image = Nothing
        Me.Key4.ImageDisabled = Nothing
        Me.Key4.ImageDown = Nothing
        Me.Key4.ImageHover = Nothing
        Me.Key4.Location = New System.Drawing.Point(204, 0)
        Me.Key4.Name = "Key4"
        Me.Key4.Size = New System.Drawing.Size(64, 36)
        Me.Key4.TabIndex = 3
        Me.Key4.TabStop = False
        Me.Key4.TextShift = Nothing
        Me.Key4.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key4.Title = Nothing
        '
        'Key5
        '
        Me.Key5.BackColor = System.Drawing.Color.White
        Me.Key5.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key5.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key5.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key5.Image = Nothing
        Me.Key5.ImageDisabled = Nothing
        Me.Key5.ImageDown = Nothing
        Me.Key5.ImageHover = Nothing
        Me.Key5.Location = New System.Drawing.Point(276, 0)
        Me.Key5.Name = "Key5"
        Me.Key5.Size = New System.Drawing.Size(64, 36)
        Me.Key5.TabIndex = 4
        Me.Key5.TabStop = False
        Me.Key5.TextShift = Nothing
        Me.Key5.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key5.Title = Nothing
        '
        'Key6
        '
        Me.Key6.BackColor = System.Drawing.Color.White
        Me.Key6.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key6.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key6.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key6.Image = Nothing
        Me.Key6.ImageDisabled = Nothing
        Me.Key6.ImageDown = Nothing
        Me.Key6.ImageHover = Nothing
        Me.Key6.Location = New System.Drawing.Point(336, 0)
        Me.Key6.Name = "Key6"
        Me.Key6.Size = New System.Drawing.Size(64, 36)
        Me.Key6.TabIndex = 5
        Me.Key6.TabStop = False
        Me.Key6.TextShift = Nothing
        Me.Key6.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key6.Title = Nothing
        '
        'Key7
        '
        Me.Key7.BackColor = System.Drawing.Color.White
        Me.Key7.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key7.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key7.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key7.Image = Nothing
        Me.Key7.ImageDisabled = Nothing
        Me.Key7.ImageDown = Nothing
        Me.Key7.ImageHover = Nothing
        Me.Key7.Location = New System.Drawing.Point(396, 0)
        Me.Key7.Name = "Key7"
        Me.Key7.Size = New System.Drawing.Size(64, 36)
        Me.Key7.TabIndex = 6
        Me.Key7.TabStop = False
        Me.Key7.TextShift = Nothing
        Me.Key7.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key7.Title = Nothing
        '
        'Key8
        '
        Me.Key8.BackColor = System.Drawing.Color.White
        Me.Key8.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key8.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key8.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key8.Image = Nothing
        Me.Key8.ImageDisabled = Nothing
        Me.Key8.ImageDown = Nothing
        Me.Key8.ImageHover = Nothing
        Me.Key8.Location = New System.Drawing.Point(456, 0)
        Me.Key8.Name = "Key8"
        Me.Key8.Size = New System.Drawing.Size(64, 36)
        Me.Key8.TabIndex = 7
        Me.Key8.TabStop = False
        Me.Key8.TextShift = Nothing
        Me.Key8.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key8.Title = Nothing
        '
        'Key9
        '
        Me.Key9.BackColor = System.Drawing.Color.White
        Me.Key9.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key9.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key9.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key9.Image = Nothing
        Me.Key9.ImageDisabled = Nothing
        Me.Key9.ImageDown = Nothing
        Me.Key9.ImageHover = Nothing
        Me.Key9.Location = New System.Drawing.Point(528, 0)
        Me.Key9.Name = "Key9"
        Me.Key9.Size = New System.Drawing.Size(64, 36)
        Me.Key9.TabIndex = 8
        Me.Key9.TabStop = False
        Me.Key9.TextShift = Nothing
        Me.Key9.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key9.Title = Nothing
        '
        'Key10
        '
        Me.Key10.BackColor = System.Drawing.Color.White
        Me.Key10.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key10.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key10.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key10.Image = Nothing
        Me.Key10.ImageDisabled = Nothing
        Me.Key10.ImageDown = Nothing
        Me.Key10.ImageHover = Nothing
        Me.Key10.Location = New System.Drawing.Point(588, 0)
        Me.Key10.Name = "Key10"
        Me.Key10.Size = New System.Drawing.Size(64, 36)
        Me.Key10.TabIndex = 9
        Me.Key10.TabStop = False
        Me.Key10.TextShift = Nothing
        Me.Key10.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key10.Title = Nothing
        '
        'Key11
        '
        Me.Key11.BackColor = System.Drawing.Color.White
        Me.Key11.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key11.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key11.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key11.Image = Nothing
        Me.Key11.ImageDisabled = Nothing
        Me.Key11.ImageDown = Nothing
        Me.Key11.ImageHover = Nothing
        Me.Key11.Location = New System.Drawing.Point(648, 0)
        Me.Key11.Name = "Key11"
        Me.Key11.Size = New System.Drawing.Size(64, 36)
        Me.Key11.TabIndex = 10
        Me.Key11.TabStop = False
        Me.Key11.TextShift = Nothing
        Me.Key11.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key11.Title = Nothing
        '
        'Key12
        '
        Me.Key12.BackColor = System.Drawing.Color.White
        Me.Key12.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Key12.ForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key12.HoverForeColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Key12.Image = Nothing
        Me.Key12.ImageDisabled = Nothing
        Me.Key12.ImageDown = Nothing
        Me.Key12.ImageHover = Nothing
        Me.Key12.Location = New System.Drawing.Point(708, 0)
        Me.Key12.Name = "Key12"
        Me.Key12.Size = New System.Drawing.Size(64, 36)
        Me.Key12.TabIndex = 11
        Me.Key12.TabStop = False
        Me.Key12.TextShift = Nothing
        Me.Key12.TextType = Jaltazo.Controls.HFunctionKeyButton.TextTypes.Normal
        Me.Key12.Title = Nothing
        '
        'HFunctionKey
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Key12)
        Me.Controls.Add(Me.Key11)
        Me.Controls.Add(Me.Key10)
        Me.Controls.Add(Me.Key9)
        Me.Controls.Add(Me.Key8)
        Me.Controls.Add(Me.Key7)
        Me.Controls.Add(Me.Key6)
        Me.Controls.Add(Me.Key5)
        Me.Controls.Add(Me.Key4)
        Me.Controls.Add(Me.Key3)
        Me.Controls.Add(Me.Key2)
        Me.Controls.Add(Me.Key1)
        Me.Name = "HFunctionKey"
        Me.Size = New System.Drawing.Size(800, 36)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
