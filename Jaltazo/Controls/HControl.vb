' Moves focus from a user control to the neighbouring tab-stop control on its parent form,
' entering containers and wrapping at the ends.
Imports System.Windows.Forms
Namespace Controls

Public Class HControl

    Public Shared Function SelectNextControl(ByVal ctl As UserControl, ByVal e As KeyEventArgs) As Boolean

        ' Keys other than Enter return False. Shift+Enter moves backward.
        If e.KeyCode = Keys.Enter Then

            If e.Shift Then
                Return ctl.ParentForm.SelectNextControl(ctl, False, True, True, True)

            Else
                Return ctl.ParentForm.SelectNextControl(ctl, True, True, True, True)
            End If

        End If

    End Function

    Public Shared Function SelectNextControl(ByVal ctl As UserControl, Optional ByVal forward As Boolean = True) As Boolean

        Return ctl.ParentForm.SelectNextControl(ctl, forward, True, True, True)

    End Function
End Class

End Namespace
