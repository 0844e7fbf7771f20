' Dialog that collects a row filter string and hands it to the caller through a public field.
Option Strict Off
Option Explicit On
Imports Jaltazo.HControls
Public Class SetRowFilterDialog

    ''' <summary>
    ''' Stays empty until the SaveSetting event copies the text box into it.
    ''' </summary>
    Public FilterValue As String = ""

    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub SetRowFilterDialog_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SaveSetting
        Me.FilterValue = txtFilterValue.Text
    End Sub

End Class
