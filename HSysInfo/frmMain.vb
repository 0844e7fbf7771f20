' Shows a system-information report and lets the user save it, copy it, open it in a mail client
' or send a file by SMTP. On load, the command-line arguments are sorted: names ending in .exe
' fill appfile, names ending in .dll fill modulefile, and one starting with /C: supplies a
' comment. All three go, with the program's own path, to clsSystem.GetAllSystemInformation, whose
' text fills txtData. The save, copy and mailto buttons work from that text. The SMTP button
' attaches HSysInfo.txt from the startup folder, which is the name and folder the save dialog
' proposes.
Imports System.IO
Imports Jaltazo.Forms.Dialog
Imports System.Web.Mail
Imports System.Text

Public Class frmMain

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region " メンバー変数 "
    ''' <summary>システム情報処理クラス</summary>
    Private m_cSys As New clsSystem
    ''' <summary>アプリケーションパス</summary>
    Private appfile() As String
    ''' <summary>モジュールパス</summary>
    Private modulefile() As String
#End Region

    'アプリケーションのメインエントリー ポイントです。
    <STAThread()> Shared Sub Main()
        Application.Run(New frmMain())
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim args() As String

        Dim strComment As String = ""
        '引数を取得する(1つ目にはアプリケーション自身のパスが入っている)
        args = Environment.GetCommandLineArgs()
        ' GetCommandLineArgs puts the executable path at index 0, so an upper bound of 1 or more
        ' means at least one real argument. Without one, appfile and modulefile stay Nothing when
        ' passed on.
        If args.GetUpperBound(0) >= 1 Then
            Dim appCnt, moduleCnt As Integer
            appCnt = 0
            moduleCnt = 0
            Dim i As Integer
            ' This first pass only counts, so both arrays can be sized exactly before they are
            ' filled.
            For i = 1 To args.GetUpperBound(0)
                If Path.GetExtension(args(i)) = ".exe" Then
                    appCnt = appCnt + 1
                ElseIf Path.GetExtension(args(i)) = ".dll" Then
                    moduleCnt = moduleCnt + 1
                End If
            Next
            ' A count of 0 gives an upper bound of -1, which makes an empty array rather than
            ' Nothing. For example, the arguments a.exe /C:x give appfile a length of 1 and
            ' modulefile a length of 0.
            ReDim appfile(appCnt - 1)
            ReDim modulefile(moduleCnt - 1)
            appCnt = 0
            moduleCnt = 0
            ' The tests here repeat in the same order as the counting pass, so each index stays
            ' within its counted size. Because the extension tests come first, /C:note.exe is
            ' taken as an application, and a later /C: argument overrides an earlier one.
            For i = 1 To args.GetUpperBound(0)
                If Path.GetExtension(args(i)) = ".exe" Then
                    'ファイルのパスを取得
                    appfile(appCnt) = args(i)
                    appCnt = appCnt + 1
                ElseIf Path.GetExtension(args(i)) = ".dll" Then
                    'ファイルのパスを取得
                    modulefile(moduleCnt) = args(i)
                    moduleCnt = moduleCnt + 1
                ElseIf args(i).StartsWith("/C:") Then
                    strComment = args(i).Substring(3)
                End If
            Next
            btnExit.Text = "閉じる"
            Me.ShowInTaskbar = False
        Else
            btnExit.Text = "終了"
        End If
        txtData.Text = m_cSys.GetAllSystemInformation(Application.ExecutablePath, appfile, modulefile, 0, False, strComment)

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim vsaveFile As New SaveFileDialog()

        vsaveFile.FileName = "HSysInfo.txt"
        'はじめのファイル名を指定する
        '※ファイル名の最初の部分だけを指定する場合は、
        '例：
        '        "HSysInfo"
        '       のようにする
        vsaveFile.InitialDirectory = Application.StartupPath
        'はじめに表示されるフォルダを指定する
        '指定しない（空の文字列）の時は、現在のディレクトリが表示される
        vsaveFile.Filter = "テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
        vsaveFile.FilterIndex = 0
        vsaveFile.Title = "システム情報の保存"
        'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
        vsaveFile.RestoreDirectory = True

        'OK ボタンがクリックされたとき、選択されたファイルに保存する
        If vsaveFile.ShowDialog() = DialogResult.OK Then
            ' Passing False overwrites an existing file, and the text is written in code page 932
            ' instead of the writer's default encoding.
            Dim sWriter As New StreamWriter(vsaveFile.FileName, False, System.Text.Encoding.GetEncoding(932))
            sWriter.Write(txtData.Text)
            sWriter.Close()
        End If

    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        ' Only the current selection in txtData goes to the clipboard.
        txtData.Copy()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    Private Sub btnSendMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMail.Click
        Try
            Dim title, strTo, msgBody, setData As String
            Dim work As Char
            Dim i As Integer

            title = "システム情報 "
            strTo = "support@vendor.example"
            msgBody = txtData.Text
            setData = ""

            ' The body is built one character at a time, so it can go into the URI as it stands.
            ' For example, "A" CR LF "B" tab "C" becomes A%0D%0AB followed by four spaces and C.
            For i = 0 To msgBody.Length - 1
                work = msgBody.Chars(i)

                ' Each LF (a CR LF or a lone LF) becomes an encoded CR LF line break, each tab four
                ' spaces, and every other character is URL-encoded.
                If work = ControlChars.Cr Then
                ElseIf work = ControlChars.Lf Then
                    setData = setData & "%0D%0A"
                ElseIf work = ControlChars.Tab Then
                    setData = setData & "    "
                Else
                    setData = setData & Uri.EscapeDataString(work)
                End If
            Next

            Dim StrMAIL As String
            StrMAIL = "mailto:" + strTo + "?subject=" + Uri.EscapeDataString(title) + "&body=" + setData

            ' Starting a mailto: URI opens the default mail client with the fields filled in, and
            ' this form sends nothing itself.
            Process.Start(StrMAIL)
        Catch eX As Exception
            ' Any failure while building or launching the URI is shown through
            ' HDialog.MessageError instead of propagating.
            HDialog.MessageError(eX)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the mailto button, this sends a fixed test text instead of txtData and attaches the
    ''' saved report file.
    ''' </summary>
    Private Sub btnSendMailSMTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMailSMTP.Click
        'System.Web.dllが必要

        Dim mailAttachment1 As MailAttachment
        Dim email As New MailMessage()
        email.From = "sender@mail.example"
        email.To = "recipient@mail.example"
        email.Subject = "テストSMTP"
        email.Body = "こんにちは。これはテストです。"
        email.BodyEncoding = System.Text.Encoding.GetEncoding(50220)
        ' This expects the report to have been saved under its proposed name in the startup
        ' folder.
        mailAttachment1 = New MailAttachment(Application.StartupPath & "\HSysInfo.txt")
        email.Attachments.Add(mailAttachment1)
        SmtpMail.SmtpServer = "ybbsmtp.mail.yahoo.co.jp"
        Try
            SmtpMail.Send(email)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

    End Sub

End Class
