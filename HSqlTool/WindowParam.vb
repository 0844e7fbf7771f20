''' <summary>
''' Stores the tree panel's width, pin and visibility; the constructor calls ResetValue, so a new
''' object starts at width 200, pinned and visible.
''' </summary>
<Serializable()> Public Class WindowParam
    Public Const XML_FILENAME As String = "WindowParam.xml"

    Public LastPanelTreeWidth As Integer
    Public PanelTreePin As Boolean
    Public PanelTreeVisible As Boolean

    Public Sub ResetValue()
        LastPanelTreeWidth = 200
        PanelTreePin = True
        PanelTreeVisible = True
    End Sub

    Public Sub New()
        MyBase.New()
        ResetValue()
    End Sub
End Class
