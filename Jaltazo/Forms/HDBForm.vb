' Base form that owns a SQL Server connection whose settings come from an XML file. OpenDB passes
' Param and XmlFileName to HSerialize.Deserialize, builds the connection string from Param and
' opens it; CloseDB closes it, and the Closed handler calls CloseDB automatically. Load starts
' TimerAfterLoad, which raises AfterLoad once, after Load has returned.
Namespace Forms
    Public Class HDBForm
        Public Connection As New System.Data.SqlClient.SqlConnection
        Public Param As New Jaltazo.Parameter.HDatabase
        ''' <summary>
        ''' Set this before calling OpenDB to read settings from a different file.
        ''' </summary>
        Public XmlFileName As String = Parameter.HDatabase.XML_FILENAME

        Public Event AfterLoad()

        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Any failure shows an error dialog and returns False instead of throwing, so callers must
        ''' check the result.
        ''' </summary>
        Public Function OpenDB() As Boolean
            Try
                HSerialize.Deserialize(Param, XmlFileName)
                Connection.ConnectionString = Data.HSql.CreateConnectionString(Param)
                ' SqlConnection.Open throws on a connection that is already open, so a second
                ' OpenDB without CloseDB returns False.
                Connection.Open()
            Catch ex As Exception
                Forms.Dialog.HDialog.MessageError(ex)
                Return False
            End Try
            Return True
        End Function

        Public Function CloseDB() As Boolean
            Try
                ' This guard makes CloseDB return True when OpenDB failed or was never called.
                If Connection.State = ConnectionState.Open Then
                    Connection.Close()
                End If
            Catch ex As Exception
                Forms.Dialog.HDialog.MessageError(ex)
                Return False
            End Try
            Return True
        End Function

        Private Sub HDBForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            TimerAfterLoad.Enabled = True
        End Sub

        Private Sub TimerAfterLoad_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerAfterLoad.Elapsed
            ' The timer is disabled before raising AfterLoad so the event fires only once per
            ' Load.
            TimerAfterLoad.Enabled = False
            RaiseEvent AfterLoad()
        End Sub

        Private Sub HDBForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        End Sub

        Private Sub HDBForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
            CloseDB()
        End Sub
    End Class
End Namespace
