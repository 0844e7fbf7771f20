Namespace Parameter

    ''' <summary>
    ''' エクセルクラスを生成するための情報クラス
    ''' </summary>
    <Serializable()> _
    Public Class HExcel

        ''' <summary>
        ''' 設定ファイル名
        ''' </summary>
        Public Const XML_FILENAME As String = "HExcel.xml"

        ''' <summary>
        ''' プロバイダ
        ''' </summary>
        Public Property Provider As String

        ''' <summary>
        ''' 拡張プロパティ
        ''' </summary>
        Public Property ExtendedProperties As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            Me.Provider = "Microsoft.Jet.OLEDB.4.0"
            Me.ExtendedProperties = "Excel 8.0"
        End Sub

    End Class

End Namespace
