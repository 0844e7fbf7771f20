Namespace Parameter

    ''' <summary>
    ''' データベース設定クラス
    ''' </summary>
    <Serializable()> _
    Public Class HDatabase

        ''' <summary>
        ''' 設定ファイル名
        ''' </summary>
        Public Const XML_FILENAME As String = "HDatabase.xml"

#Region " フィールド "

        ''' <summary>
        ''' 初回起動であるか
        ''' </summary>
        Private _FirstStartUp As Boolean = True

        ''' <summary>
        ''' インスタンス名
        ''' </summary>
        Private _InstanceName As String = ""

        ''' <summary>
        ''' データベース名
        ''' </summary>
        Private _DatabaseName As String = ""

        ''' <summary>
        ''' データベースにログインするユーザー名
        ''' </summary>
        Private _UserID As String = "sa"

        ''' <summary>
        ''' データベースにログインするユーザーのパスワード
        ''' </summary>
        Private _Password As String = ""

        ''' <summary>
        ''' ログインモード
        ''' </summary>
        Private _LoginMode As Integer = 1

#End Region

#Region " プロパティ "

        ''' <summary>
        ''' 初回起動であるか
        ''' </summary>
        ''' <value>初回起動であるか</value>
        Public Property FirstStartUp() As Boolean
            Get
                ' XmlSerializer writes and reads these public read-write properties, not the
                ' private fields, so each property needs both accessors to round-trip through
                ' HSerialize.
                Return _FirstStartUp
            End Get
            Set(ByVal Value As Boolean)
                ' Fields start at their initializers, and deserialization sets only the elements
                ' present, so a file lacking an element keeps that default; FirstStartUp, for
                ' example, stays True.
                _FirstStartUp = Value
            End Set
        End Property

        ''' <summary>
        ''' インスタンス名
        ''' </summary>
        ''' <value>インスタンス名</value>
        Public Property InstanceName() As String
            Get
                Return _InstanceName
            End Get
            Set(ByVal Value As String)
                ' Setters store any value without validation, including Nothing.
                _InstanceName = Value
            End Set
        End Property

        ''' <summary>
        ''' データベース名
        ''' </summary>
        ''' <value>データベース名</value>
        Public Property DatabaseName() As String
            Get
                Return _DatabaseName
            End Get
            Set(ByVal Value As String)
                ' HSetDatabase fills this from its database name box before saving.
                _DatabaseName = Value
            End Set
        End Property

        ''' <summary>
        ''' データベースにログインするユーザー名
        ''' </summary>
        ''' <value>データベースにログインするユーザー名</value>
        Public Property UserID() As String
            Get
                ' Defaults to sa unless the settings file supplies another user.
                Return _UserID
            End Get
            Set(ByVal Value As String)
                _UserID = Value
            End Set
        End Property

        ''' <summary>
        ''' データベースにログインするユーザーのパスワード
        ''' </summary>
        ''' <value>データベースにログインするユーザーのパスワード</value>
        Public Property Password() As String
            Get
                ' Holds whatever was last set; SerializeDB swaps in the encrypted form only while
                ' writing, and DeserializeDB decrypts it after reading.
                Return _Password
            End Get
            Set(ByVal Value As String)
                ' DeserializeDB leaves a blank or whitespace-only value as it is.
                _Password = Value
            End Set
        End Property

        ''' <summary>
        ''' ログインモード
        ''' </summary>
        ''' <value>ログインモード</value>
        Public Property LoginMode() As Integer
            Get
                Return _LoginMode
            End Get
            Set(ByVal Value As Integer)
                ' Stored as a plain Integer with no range check; the default is 1.
                _LoginMode = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
