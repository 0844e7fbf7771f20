' Edits one SELECT command: LoadSetting copies SelectCommand into the text box and SaveSetting
' copies it back, so callers set the field before showing and read it afterward.
Imports Jaltazo.Forms.Dialog
Public Class ExecSelectCommandDialog
  Inherits HOptionDialog

  Public SelectCommand As String = ""

  Private Sub ExecSelectCommandDialog_LoadSetting(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LoadSetting
    Me.txtSelectCommand.Text = SelectCommand
  End Sub

  Private Sub ExecSelectCommandDialog_SaveSetting(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SaveSetting
    SelectCommand = Me.txtSelectCommand.Text
  End Sub
End Class
