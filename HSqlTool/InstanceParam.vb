''' <summary>
''' Holds one serializable instance login entry; per its comment, LoginMode 1 means integrated
''' security.
''' </summary>
<Serializable()> Public Class InstanceParam
    Public Const XML_FILENAME As String = "InstanceParam.xml"

    Public Enable As Boolean = False

    Public InstanceName As String = ""
    Public UserID As String = "sa"
    Public Password As String = ""
    Public LoginMode As Integer = 1  ' 1 : IntegratedSecurity
End Class
