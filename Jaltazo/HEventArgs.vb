''' <summary>
''' ダイアログイベントの引数クラス
''' </summary>
Public Class HDialogEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' 処理をキャンセルするか
    ''' </summary>
    Public Cancel As Boolean = False

End Class

''' <summary>
''' キーイベントの引数クラス
''' </summary>
Public Class HKeyEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Key code of the event; the modifier states are held separately in Shift, Control and Alt.
    ''' </summary>
    Public Keys As System.Windows.Forms.Keys
    Public Shift As Boolean = False
    Public Control As Boolean = False
    Public Alt As Boolean = False
    ''' <summary>
    ''' These are plain public fields, so any handler can set Handled or Text.
    ''' </summary>
    Public Handled As Boolean = False
    Public Text As String = ""

End Class
