Imports Jaltazo.Parameter

<Serializable()> Public Class SettingParam
    Public Const XML_FILENAME As String = "SettingParam.xml"
    Public Const MAX_INSTANCE As Integer = 10

    Public SaveTextNull As String = ""            ' NULL値の表示
    Public LastPathTextSave As String = ""        ' 最後に使ったテキストファイル出力のパス
    Public LastPathBackup As String = ""          ' 最後に使ったバックアップのパス

    Public DBDisplaySystemInfo As Boolean = False    ' データベース一覧のシステムテーブルを表示するか (20090818)
    Public DBConnectionTimeout As Integer = 15        ' DBへの接続タイムアウト (20090818)
    ''' <summary>
    ''' VB bounds give 11 slots (0 to 10); the constructor fills only 0 to 9, so slot 10 stays
    ''' Nothing.
    ''' </summary>
    Public Instance(MAX_INSTANCE) As InstanceParam
    Public LastPCName As String = ""

    Private Const SQL_CONNECTIONSTRING1 As String = "integrated security=SSPI;data source="
    ''' <summary>
    ''' With pooling off, every Open makes a new physical connection.
    ''' </summary>
    Private Const SQL_CONNECTIONSTRING2 As String = ";persist security info=False;Pooling=false;initial catalog="
    Private Const SQL_CONNECTIONSTRING1_SQL As String = "integrated security=false;data source="

    Public Sub New()
        MyBase.New()

        For i As Integer = 0 To MAX_INSTANCE - 1
            Instance(i) = New InstanceParam
        Next
    End Sub

    ''' <summary>
    ''' LoginMode 1 gives Windows login. Instance "SV1" and database "master" give "integrated
    ''' security=SSPI;data source=SV1;persist security info=False;Pooling=false;initial
    ''' catalog=master". Any other mode appends Password and User ID.
    ''' </summary>
    Public Function CreateConnectionString(ByVal param As Jaltazo.Parameter.HDatabase) As String
        Dim rReturn As String
        If param.LoginMode = 1 Then
            rReturn = SQL_CONNECTIONSTRING1 & param.InstanceName & SQL_CONNECTIONSTRING2 & param.DatabaseName
        Else
            rReturn = SQL_CONNECTIONSTRING1_SQL & param.InstanceName & SQL_CONNECTIONSTRING2 & param.DatabaseName & ";"
            rReturn = rReturn & "Password=" & param.Password & ";User ID=" & param.UserID
        End If
        Return rReturn
    End Function
End Class
