''' <summary>
''' Shows a modal, OK-only error box titled "エラー" for either a message or an exception's Message,
''' and returns the clicked result.
''' </summary>
Public Class ErrorDialog
    Public Shared Function MessageError(ByVal Message As String) As DialogResult
        Return MessageBox.Show(Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

    Public Shared Function MessageError(ByVal ex As Exception) As DialogResult
        Return MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

End Class
