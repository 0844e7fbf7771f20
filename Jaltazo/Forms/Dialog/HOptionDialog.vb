' A settings dialog that leaves loading and saving to its subscribers. On load it applies the
' tool-window design and then raises LoadSetting. OK raises OkButtonClick with a cancellable
' argument; only if no handler sets Cancel does it raise SaveSetting, return DialogResult.OK and
' close. Cancel and Escape share one path that raises CancelButtonClick and then closes with
' DialogResult.Cancel.
Option Explicit On
Namespace Forms.Dialog
Public Class HOptionDialog
    Inherits Form
    Public Event SaveSetting(ByVal sender As Object, ByVal e As EventArgs)
    Public Event LoadSetting(ByVal sender As Object, ByVal e As EventArgs)
    Public Event OkButtonClick(ByVal sender As Object, ByVal e As HDialogEventArgs)
    Public Event CancelButtonClick(ByVal sender As Object, ByVal e As HDialogEventArgs)
    Public Sub New()
        '初期設定を読み込む
        InitializeComponent()

    End Sub

    Public Property OkButton() As Button
        Get
            Return btnOk
        End Get
        Set(ByVal value As Button)
            btnOk = value
        End Set
    End Property

    Public Property CancelButton() As Button
        Get
            Return btnCancel
        End Get
        Set(ByVal value As Button)
            btnCancel = value
        End Set
    End Property

    Private Sub HOptionDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call HDesign.FormDesign(Me, HFormType.ToolWindow)
        RaiseEvent LoadSetting(sender, e)
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim ex As New HDialogEventArgs
        ex.Cancel = False
        RaiseEvent OkButtonClick(sender, ex)
        ' A handler that sets Cancel keeps the dialog open with nothing saved.
        If ex.Cancel = True Then
        Else
            RaiseEvent SaveSetting(sender, e)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim ex As New HDialogEventArgs
        ' The Cancel flag on this argument is never read, so the dialog closes whatever handlers
        ' set.
        RaiseEvent CancelButtonClick(sender, ex)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub HOptionDialog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Both buttons stay fixed to the bottom-right corner. A 300 by 400 form puts both at Top
        ' 346, with OK at Left 128 and Cancel at Left 212.
        btnOk.Top = Me.Height - 64 + 10
        btnOk.Left = Me.Width - 180 + 8
        btnCancel.Top = Me.Height - 64 + 10
        btnCancel.Left = Me.Width - 96 + 8
    End Sub
    Private Sub HOptionDialog_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                'キャンセルボタンを押す。
                btnCancel.PerformClick()
        End Select
    End Sub

End Class
End Namespace
