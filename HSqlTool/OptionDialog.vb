' Options dialog whose construction only builds its designer-defined controls.
Option Strict On
Option Explicit On
Imports Jaltazo.Forms.Dialog
Public Class OptionDialog

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

End Class
