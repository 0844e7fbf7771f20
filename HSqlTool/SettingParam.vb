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

    Public Sub New()
        MyBase.New()

        For i As Integer = 0 To MAX_INSTANCE - 1
            Instance(i) = New InstanceParam
        Next
    End Sub

    ''' <summary>
    ''' LoginMode 1 gives Windows login: instance "SV1" and database "master" give integrated
    ''' security, data source SV1, persist security info False, Pooling false (every Open makes a
    ''' new physical connection) and initial catalog master. Any other mode adds Password and User
    ''' ID. The library's HSql builds it, quoting each value, so a ";" or "key=value" in a name or
    ''' password stays part of that value.
    ''' </summary>
    Public Function CreateConnectionString(ByVal param As Jaltazo.Parameter.HDatabase) As String
        Return Jaltazo.Data.HSql.CreateConnectionString(param)
    End Function
End Class
