' Builds one plain-text system report as a single string, with Japanese section headings and CRLF
' line endings, for display or saving by the caller. GetAllSystemInformation appends each section
' in a fixed order: caller-supplied application and module file versions, an optional version
' file, WMI operating-system and memory data, per-drive details through the COM FileSystemObject,
' environment flags, screen, printers, runtime, special folders, then an optional trailing
' message. GetBoolString turns the SystemInformation flags into Japanese yes/no words. No state is
' kept between calls, so each call rebuilds the report from scratch.
Imports System.Drawing
Imports System.IO

Imports System.Management
Imports System.Runtime.InteropServices

''' <summary>
'''システム情報を取得するクラス
''' </summary>
''' <remarks>
'''System.Managementを参照に追加
'''</remarks>
Public Class clsSystem

#Region "システム情報取得"
    ''' <summary>
    ''' システム情報を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' System.Management.dllの参照を追加
    ''' Imports System.Management
    '''システムにインストールされているアプリケーション、モジュールは
    '''それぞれ引数としてさしせる(（application())、（modulefile()）
    '''</remarks>
    Public Function GetAllSystemInformation(Optional ByVal sysinfopath As String = "", Optional ByVal application() As String = Nothing, Optional ByVal modulefile() As String = Nothing, Optional ByVal type As Integer = 0, Optional dispinfo As Boolean = False, Optional ByVal exMsg As String = "") As String

        ' The wait cursor stays up during the slow WMI, COM and printer queries and is put back
        ' just before the normal return.
        Cursor.Current = Cursors.WaitCursor

        Dim fso As Object
        Dim sysinfo As String = ""
        Dim i As Integer
        Dim Drives() As String = System.Environment.GetLogicalDrives
        Dim objDrive As Object


        Dim sDrive As String
        Dim sDriveLetter As String

        sysinfo &= "========================================" & vbCrLf
        sysinfo &= "システム情報" & vbCrLf
        sysinfo &= "========================================" & vbCrLf
        sysinfo &= "日付：" & Now & vbCrLf
        sysinfo &= vbCrLf

        If Not IsNothing(application) Then
            sysinfo &= "■アプリケーション情報" & vbCrLf
            For i = 0 To application.GetUpperBound(0)
                ' Paths that do not exist are skipped without a line, so the section can end up
                ' holding only its heading.
                If File.Exists(application(i)) Then

                    Dim fis As FileVersionInfo = FileVersionInfo.GetVersionInfo(application(i))

                    ' The report's own executable is left out, matched by file name only and
                    ' case-insensitively through ToUpper.
                    If Not Path.GetFileName(application(i)).ToUpper() = "HSYSINFO.EXE" Then

                        sysinfo &= "[" & Path.GetFileName(application(i)) & "] " & Path.GetDirectoryName(application(i)) & vbCrLf
                        sysinfo &= vbTab & "プロダクト名：" & fis.ProductName & vbCrLf
                        sysinfo &= vbTab & "バージョン：" & fis.ProductVersion & vbCrLf

                    End If
                End If
            Next
            sysinfo &= vbCrLf
        End If

        If Not IsNothing(modulefile) Then
            sysinfo &= "■モジュール情報" & vbCrLf
            For i = 0 To modulefile.GetUpperBound(0)
                If File.Exists(modulefile(i)) Then
                    Dim fis As FileVersionInfo = FileVersionInfo.GetVersionInfo(modulefile(i))
                    ' Modules are shown by their full path as passed in, not just the file name,
                    ' followed by the product version.
                    sysinfo &= modulefile(i) & "  バージョン：" & fis.ProductVersion & vbCrLf
                End If
            Next
            sysinfo &= vbCrLf
        End If

        sysinfo &= "■システム情報" & vbCrLf
        ' Like the files above, a path that does not exist (the default "") writes no version line.
        If File.Exists(sysinfopath) Then
            Dim fI As FileVersionInfo = FileVersionInfo.GetVersionInfo(sysinfopath)
            sysinfo &= vbTab & "バージョン" & fI.ProductVersion & vbCrLf
        End If
        sysinfo &= vbCrLf

        sysinfo &= "■OS/メモリ情報" & vbCrLf
        ' Win32_OperatingSystem normally yields one instance, but every instance returned gets its
        ' own OS and memory block.
        Dim mems As ManagementClass = New ManagementClass("Win32_OperatingSystem")
        Dim mocs As ManagementObjectCollection = mems.GetInstances()
        Dim moc As ManagementObject
        For Each moc In mocs
            'OSの表示
            sysinfo &= "OS：" & moc("caption").ToString & " " & moc("version").ToString & " " & moc("buildnumber").ToString & vbCrLf
            'メモリ
            sysinfo &= "メモリ：" & vbCrLf
            Dim mem As Decimal

            mem = CType(moc("TotalVisibleMemorySize"), Decimal)
            ' WMI reports these sizes in kilobytes, so dividing by 1024 gives MB; for example
            ' 8388608 KB becomes 8192 and prints as "8192MB", with "###" rounding to a whole
            ' number.
            mem = mem / 1024&
            sysinfo &= vbTab & "合計物理メモリ：" & Format(mem, "###") & "MB" & vbCrLf

            mem = CType(moc("FreePhysicalMemory"), Decimal)
            mem = mem / 1024&
            sysinfo &= vbTab & "利用可能な物理メモリ：" & Format(mem, "###") & "MB" & vbCrLf
        Next moc
        sysinfo &= vbCrLf

        'ドライブ情報
        sysinfo &= "■ドライブ情報" & vbCrLf

        '共通処理
        fso = CreateObject("Scripting.FileSystemObject")

        For Each sDrive In Drives

            ' GetLogicalDrives returns roots such as "C:\", and GetDrive is given only the first
            ' character, the letter.
            sDriveLetter = Mid(sDrive, 1, 1)

            objDrive = fso.GetDrive(sDriveLetter)

            sysinfo &= vbTab & sDrive

            ' These numbers are the FileSystemObject DriveType codes; only fixed hard disks (2)
            ' get capacity and free-space lines.
            Select Case objDrive.DriveType
                Case 0
                    sysinfo &= " 不明" & vbCrLf
                Case 1
                    sysinfo &= " リムーバブルディスク" & vbCrLf
                Case 2
                    sysinfo &= " ハードディスク" & vbCrLf
                    ' Bytes divided by 1048576 give MB and then by 1024 give GB; for example
                    ' 536870912000 bytes gives 512000 MB, then 500, printed as "500.00".
                    Dim gSize As Decimal = CType(objDrive.TotalSize, Decimal) / 1048576
                    Dim gSize2 As Single = gSize / 1024
                    sysinfo &= vbTab & vbTab & "容量：" & vbTab & Format(gSize2, "0.00") & "GBバイト" & vbCrLf

                    gSize = CType(objDrive.FreeSpace, Decimal) / 1048576
                    gSize2 = gSize / 1024
                    sysinfo &= vbTab & vbTab & "空き領域：" & vbTab & Format(gSize2, "0.00") & "GBバイト" & vbCrLf
                Case 3
                    sysinfo &= " ネットワークドライブ" & vbCrLf
                Case 4
                    sysinfo &= " CD-ROM" & vbCrLf
                Case 5
                    sysinfo &= " RAMディスク" & vbCrLf
                Case Else
                    ' An unlisted type code still ends the drive's line, leaving the root with no
                    ' type label.
                    sysinfo &= vbCrLf
            End Select
        Next

        sysinfo &= vbCrLf

        sysinfo &= "■環境" & vbCrLf
        sysinfo &= "コンピュータ名：" & SystemInformation.ComputerName & vbCrLf
        sysinfo &= "ユーザ名：" & SystemInformation.UserName & vbCrLf
        ' Passing "あり" makes each flag print as あり for True and なし for False.
        sysinfo &= "マウス：" & GetBoolString(SystemInformation.MousePresent, "あり") & vbCrLf
        sysinfo &= "ネットワーク接続：" & GetBoolString(SystemInformation.Network, "あり") & vbCrLf
        sysinfo &= "セキュリティ：" & GetBoolString(SystemInformation.Secure, "あり") & vbCrLf
        sysinfo &= vbCrLf


        sysinfo &= "■表示情報" & vbCrLf
        ' Only the primary monitor's full bounds are reported, not the working area or other
        ' screens.
        Dim screenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Dim screenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        sysinfo &= "画面の解像度：" & screenWidth & "x" & screenHeight & vbCrLf
        sysinfo &= vbCrLf

        '既定のプリンタ名を表示
        Dim ps As New System.Drawing.Printing.PrinterSettings()

        sysinfo &= "■プリンタ情報" & vbCrLf
        For Each printerName As String _
            In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            '既定のプリンタの時は、プリンタ名寄りに
            If (printerName = ps.PrinterName) Then
                sysinfo &= vbTab & printerName & " (通常使うプリンタ)" & vbCrLf
            Else
                sysinfo &= vbTab & printerName & vbCrLf
            End If
        Next printerName

        sysinfo &= vbCrLf

        sysinfo &= "■.NET Framework" & vbCrLf
        sysinfo &= vbTab & "バージョン：" & RuntimeEnvironment.GetSystemVersion & vbCrLf
        sysinfo &= vbTab & "インストールフォルダ：" & RuntimeEnvironment.GetRuntimeDirectory & vbCrLf
        sysinfo &= vbTab & "システム構成ファイルへのパス：" & RuntimeEnvironment.SystemConfigurationFile & vbCrLf
        sysinfo &= vbCrLf

        sysinfo &= "■フォルダ情報" & vbCrLf
        sysinfo &= vbTab & "Systemフォルダ：" & System.Environment.SystemDirectory & vbCrLf
        sysinfo &= vbTab & "Program Filesフォルダ：" & Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & vbCrLf
        sysinfo &= vbTab & "デスクトップフォルダ：" & Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & vbCrLf
        sysinfo &= vbTab & "一時フォルダ：" & System.IO.Path.GetTempPath() & vbCrLf
        sysinfo &= vbCrLf

        If exMsg <> "" Then
            ' The message is appended as given, with no newline added after it.
            sysinfo &= exMsg
        End If

        Cursor.Current = Cursors.Default

        Return sysinfo

    End Function
#End Region

#Region "ブール値から文字列取得"
    ''' <summary>
    ''' Maps a Boolean to a Japanese pair chosen by type: "あり" gives あり or なし, and "はい" gives はい or
    ''' いいえ; any other type matches no case and the function returns Nothing.
    ''' </summary>
    Private Function GetBoolString(ByVal value As Boolean, Optional ByVal type As String = "あり") As String
        Select Case type
            Case "あり"
                If value Then Return "あり" Else Return "なし"
            Case "はい"
                If value Then Return "はい" Else Return "いいえ"
        End Select
    End Function
#End Region

End Class
