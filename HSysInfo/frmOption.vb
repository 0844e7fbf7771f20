''' <summary>
''' Form with no controls or behaviour beyond its designer settings.
''' </summary>
Public Class frmOption

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

End Class
