Namespace Tools

''' <summary>
''' データベース設定ダイアログクラス
''' </summary>
Partial Public Class HSetDatabase

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " フィールド "

    ''' <summary>
    ''' データベース設定クラス
    ''' </summary>
    Private _ParamDB As New Jaltazo.Parameter.HDatabase

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' データベースの設定パラメータを取得、設定します。
    ''' </summary>
    ''' <value>Jaltazo.Parameter.HDatabaseクラスから返されるデータベースの設定パラメータ</value>
    Public Property ParamDB() As Parameter.HDatabase
        Get
            ' Replacing ParamDB swaps the whole object; the load handler below replaces it this
            ' way when it reads the settings file.
            Return _ParamDB
        End Get
        Set(ByVal Value As Parameter.HDatabase)
            _ParamDB = Value
        End Set
    End Property

#End Region

#Region " メソッド "

    ''' <summary>
    ''' 接続テスト
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' The check shows its own message and focuses the empty box, so nothing more is needed
        ' here on failure.
        If Not fncCheckSetting() Then Exit Sub
        ' 入力中のインスタンス名とデータベース名で、設定のログイン方法のまま接続してみる
        Dim lvParam As New Parameter.HDatabase
        ' A separate HDatabase keeps the test from altering ParamDB; only the instance and
        ' database names come from the boxes, and the login settings come from ParamDB.
        lvParam.InstanceName = Me.ibxInstanceName.Text
        lvParam.DatabaseName = Me.ibxDatabaseName.Text
        lvParam.LoginMode = Me.ParamDB.LoginMode
        lvParam.UserID = Me.ParamDB.UserID
        lvParam.Password = Me.ParamDB.Password
        Dim cn As New SqlClient.SqlConnection(Data.HSql.CreateConnectionString(lvParam))
        Try
            cn.Open()
            Forms.Dialog.HDialog.MessageOK("接続に成功しました。", "")
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError("接続できませんでした。" & vbCrLf & ex.Message)
        Finally
            ' Runs after success or failure; closing a connection that never opened is allowed.
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 設定文字列チェック
    ''' </summary>
    Private Function fncCheckSetting() As Boolean
        ' Only an exactly empty box fails; a box holding spaces passes.
        If Me.ibxInstanceName.Text = "" Then
            Forms.Dialog.HDialog.MessageOK("インスタンス名を入力してください。", "")
            Me.ibxInstanceName.Focus()
            Return False
        End If

        If Me.ibxDatabaseName.Text = "" Then
            Forms.Dialog.HDialog.MessageOK("データベース名を入力してください。", "")
            Me.ibxDatabaseName.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 設定ファイル読込
    ''' </summary>
    Private Sub HSetDatabase_LoadSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadSetting
        Try
            ' ParamDB is a property passed ByRef, so VB passes a copy and writes the deserialized
            ' object back through the setter; if the file is missing, ParamDB is unchanged.
            Jaltazo.HSerialize.Deserialize(Me.ParamDB, Parameter.HDatabase.XML_FILENAME)

            '読み込んだ設定が問題ないか？
            If Me.ParamDB.InstanceName <> "" Then
                ' An empty stored instance name keeps whatever the box already shows.
                Me.ibxInstanceName.Text = Me.ParamDB.InstanceName
            End If

            Me.ibxDatabaseName.Text = Me.ParamDB.DatabaseName

            ' 変更前ICUBE名を保持する
            Me.m_BeforeDatabaseIcube = Me.ParamDB.DatabaseName
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Holds DatabaseName as loaded, before any edit in the dialog.
    ''' </summary>
    Dim m_BeforeDatabaseIcube As String

    ''' <summary>
    ''' 設定ファイル保存
    ''' </summary>
    Private Sub HSetDatabase_SaveSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SaveSetting
        Try
            ' Box contents are copied into ParamDB before writing, so ParamDB matches what was
            ' saved.
            Me.ParamDB.InstanceName = Me.ibxInstanceName.Text
            Me.ParamDB.DatabaseName = Me.ibxDatabaseName.Text
            ' Serialize reports and absorbs its own errors, so this Catch sees only failures from
            ' the lines above it.
            Jaltazo.HSerialize.Serialize(Me.ParamDB, Parameter.HDatabase.XML_FILENAME)

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OKボタンクリック時
    ''' </summary>
    Private Sub HSetDatabase_OkButtonClick(ByVal sender As Object, ByVal e As HDialogEventArgs) Handles Me.OkButtonClick
        ' 入力が足りない間は閉じない
        e.Cancel = Not fncCheckSetting()
    End Sub

#End Region

End Class
End Namespace
