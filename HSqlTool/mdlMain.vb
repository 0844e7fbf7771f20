' Runs the main form only when no other copy holds the named mutex, and keeps shared window and
' setting objects in module fields. It also launches HSysInfo.exe with the program's exe and dll
' paths, and reads a server's version.
Imports System.IO
Imports Jaltazo.Parameter
Imports Jaltazo.Forms.Dialog



Module mdlMain
    Public WinPrm As New WindowParam
    Public SetPrm As New SettingParam
    Public DebugMode As Boolean = False

    <STAThread()> _
    Sub Main()

        DebugMode = False

        Try
            '簡易チェック
            Dim myMutex As New System.Threading.Mutex(False, "Jaltazo.Tool.SqlTool")
            ' WaitOne(0) checks without blocking; False means another process owns the mutex, so
            ' only a message appears.
            If Not myMutex.WaitOne(0, False) Then
                'すでに起動していると判断する
                HDialog.MessageOK("このプログラムは、既に起動しています。", "")
            Else
                Application.Run(New frmMain())
            End If

            ' Keeps the mutex alive until Run returns, so garbage collection cannot release it
            ' while the form is open.
            GC.KeepAlive(myMutex)

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try


    End Sub
    Public Sub DisplaySystemInfo()
        Dim param As String = ""
        Dim filenames() As String
        Dim i As Integer

        Try
            filenames = Directory.GetFiles(Application.StartupPath, "*.exe")
            For i = 0 To filenames.GetUpperBound(0)
                ' Quotes each path and adds a space, so paths containing spaces stay single
                ' arguments.
                param = param & """" & filenames(i) & """" & " "
            Next

            filenames = Directory.GetFiles(Application.StartupPath, "*.dll")
            For i = 0 To filenames.GetUpperBound(0)
                param = param & """" & filenames(i) & """" & " "
            Next

            Process.Start(Application.StartupPath & "\HSysInfo.exe", param)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub
    Public Function GetSqlVersion(ByVal cn As SqlClient.SqlConnection) As String
        Dim rVersion As String = ""

        Try
            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand("SELECT @@VERSION", cn)
            ' On failure the error is shown and an empty string is returned.
            rVersion = cmd.ExecuteScalar
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        Return rVersion
    End Function

    Public Sub SetTextBoxHide(ByRef text As TextBox)
        text.Size = New System.Drawing.Size(0, 0)
    End Sub
End Module
