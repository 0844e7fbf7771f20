''' <summary>
''' Shared helpers for the H controls. SelectNextControl moves focus inside the control's parent and
''' is called by each control's Enter key handler. InputTypes lists input modes for text boxes.
''' </summary>
Public Class HControls

#Region "ポーリング無効"

    ''' <param name="ctl"></param>
    ''' <param name="forward">true - 前にフォーカス、false - 後にフォーカス</param>
    Shared Function SelectNextControl(ByVal ctl As Control, _
    Optional ByVal forward As Boolean = True) As Boolean

        ' Asks the parent for the next control in tab order, counting only tab stops, searching
        ' nested containers and wrapping at the ends; ctl must already have a parent.
        ctl.Parent.SelectNextControl(ctl, _
        forward, True, True, True)

    End Function

    Public Class HTextBoxButtonEventArgs
        Inherits EventArgs

        Public Cancel As Boolean = False

    End Class

#End Region

#Region "テキストボックス"

    Public Enum InputTypes
        NoControl = 0
        Off = 1
        Hiragana = 2
        Katakana = 3
        KatakanaHalf = 4
        Numeric = 5
        NumericAlpha = 6
        Currency = 7
        Custom = 10
        ZipCode = 11
        TelFax = 12
        Email = 13
    End Enum

#End Region

End Class
