Namespace Forms
''' <summary>コントロールの入力タイプを定義する列挙子</summary>
<Serializable()> _
Public Enum InputType As Integer
    ''' <summary>
    ''' Zero is NoControl, the value any unassigned InputType holds by default.
    ''' </summary>
    NoControl = 0
    Off = 1
    Hiragana = 2
    Katakana = 3
    KatakanaHalf = 4
    Numeric = 5
    Alpha = 6
    NumericAlpha = 7
    ''' <summary>
    ''' Values jump from 7 to 10, so don't assume they are consecutive.
    ''' </summary>
    ZipCode = 10
    TelFax = 12
    Email = 13
End Enum

End Namespace
