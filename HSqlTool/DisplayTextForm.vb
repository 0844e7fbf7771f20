''' <summary>
''' Text result view; DisplayTextBox is public so callers can set its text.
''' </summary>
Public Class DisplayTextForm
  Inherits Jaltazo.Forms.HFunctionForm
  Public Sub New()
    MyBase.New()

    ' この呼び出しは Windows フォーム デザイナで必要です。
    ' InitializeComponent() 呼び出しの下にある初期設定コードを加えてください。
    InitializeComponent()

  End Sub

End Class
