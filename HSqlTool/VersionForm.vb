' About window that fills its labels from the running executable's file version information and
' offers system information and close buttons.
Option Strict On
Option Explicit On
Public Class VersionForm

    Public Sub New()
        MyBase.New()

        'このコールは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub VersionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reading the executable file at load time means the labels show the version resource
        ' strings of the build that is running.
        Dim ver As System.Diagnostics.FileVersionInfo
        '実行ファイルのバージョン情報を表示する
        ver = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
            System.Windows.Forms.Application.ExecutablePath)
        '製品の名前
        Me.lblProductName.Text = ver.ProductName
        'バージョン
        Me.lblVersion.Text = ver.ProductVersion
        '著作権に関する情報
        Me.lblCopyright.Text = ver.LegalCopyright

    End Sub

    Private Sub btnSystemInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSystemInfo.Click
        DisplaySystemInfo()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub
End Class
