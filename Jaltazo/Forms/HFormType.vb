Namespace Forms
''' <summary>
''' フォームの種類定義列挙子
''' </summary>
''' <remarks>0:通常ダイアログ 1:MDI親ウィンドウ 2:MDI子ウィンドウ</remarks>
Public Enum HFormType As Integer
    ''' <summary>
    ''' The remarks only describe values 0 to 2.
    ''' </summary>
    NormalDialog = 0
    MDIMain = 1
    MDIChild = 2
    ToolWindow = 3
    StatusWindow = 4
    TabedOptionWindow = 5
End Enum

End Namespace
