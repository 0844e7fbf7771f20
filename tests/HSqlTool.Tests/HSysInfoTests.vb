Imports System.Text
Imports Xunit

''' <summary>S1-S3 of HSysInfo, and T21 and T22: HSqlTool starting it and its version window.</summary>
Public Class HSysInfoTests
    Implements IDisposable

    ''' <summary>
    ''' Test output folder, where the test expects HSqlTool.exe, HSysInfo.exe and Jaltazo.dll to sit
    ''' beside the test assembly.
    ''' </summary>
    Private ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so CloseAll runs after
    ''' every test in this class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Report_ListsApplicationsModulesOsMemoryDrivesAndComment()
        Dim exe As String = IO.Path.Combine(Folder, "HSqlTool.exe")
        Dim dll As String = IO.Path.Combine(Folder, "Jaltazo.dll")
        ' The program's own path, one exe and one dll go in, with a comment as the last argument.
        ' The report is one string made of sections that the asserts below match piece by piece.
        Dim report As String = New HSysInfo.clsSystem().GetAllSystemInformation(IO.Path.Combine(Folder, "HSysInfo.exe"), {exe}, {dll}, 0, False, "test comment")
        Assert.Contains("[HSqlTool.exe] ", report)
        ' Each application gets a bracketed file-name heading, then tab-indented product-name and
        ' version lines joined by CRLF.
        Assert.Contains(vbTab & "プロダクト名：HSqlTool" & vbCrLf & vbTab & "バージョン：1.0.0", report)
        ' A module line is its full path, two spaces, then its version.
        Assert.Contains(dll & "  バージョン：1.0.0", report)
        Assert.Matches("OS：\S.* \d+\.\d+", report)
        Assert.Matches("合計物理メモリ：\d+MB", report)
        Assert.Matches("利用可能な物理メモリ：\d+MB", report)
        ' The drive line for the root "/" gives its capacity with exactly two decimals in GB, one
        ' tab deeper than the drive name.
        Assert.Matches(vbTab & "/ ハードディスク" & vbCrLf & vbTab & vbTab & "容量：" & vbTab & "\d+\.\d\dGBバイト", report)
        Assert.EndsWith(vbCrLf & "test comment", report)
        ' Without the program's own path (the default "") the report is still made.
        Assert.Contains("■OS/メモリ情報", New HSysInfo.clsSystem().GetAllSystemInformation())
    End Sub

    <Fact>
    Public Sub SaveAndCopy()
        Dim frm As New HSysInfo.frmMain
        frm.Show()
        Application.DoEvents()
        Assert.Contains("■OS/メモリ情報", frm.txtData.Text)

        ' A file name built from a new Guid under the temp folder keeps runs from colliding; the
        ' callback answers the file dialog with it.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f) If IsFileDialog(f) Then AnswerFileDialog(f, file))
            frm.btnSave.PerformClick()
        End Using
        ' The saved file must hold the text box text exactly when read back as code page 932.
        Assert.Equal(frm.txtData.Text, IO.File.ReadAllText(file, Encoding.GetEncoding(932)))
        IO.File.Delete(file)

        ' Only the heading is selected, so Copy must put just the selection on the clipboard, not
        ' the whole report.
        frm.txtData.Select(frm.txtData.Text.IndexOf("■OS/メモリ情報"), "■OS/メモリ情報".Length)
        frm.btnCopy.PerformClick()
        Assert.Equal("■OS/メモリ情報", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub SystemInformation_StartsHSysInfoWithEveryExeAndDll()
        ' Ids taken before the start let the search below pick only a process that appeared after
        ' the call.
        Dim before As New HashSet(Of Integer)(Process.GetProcesses().Select(Function(p) p.Id))
        HSqlTool.mdlMain.DisplaySystemInfo()
        Dim started As Process = Nothing
        PumpUntil(Function()
                      started = Process.GetProcesses().FirstOrDefault(Function(p) Not before.Contains(p.Id) AndAlso CommandLine(p).Contains("HSysInfo.exe"))
                      Return started IsNot Nothing
                  End Function)
        Dim args As String = CommandLine(started)
        ' Its window loads only when its assemblies are found; without them it ends at once.
        PumpUntil(Function() started.HasExited, 5000)
        Dim running As Boolean = Not started.HasExited
        If running Then started.Kill()
        Assert.True(running, "HSysInfo ended on its own")
        ' Each exe and dll in the folder must be passed on the command line.
        For Each f As String In IO.Directory.GetFiles(Folder, "*.exe").Concat(IO.Directory.GetFiles(Folder, "*.dll"))
            Assert.Contains(f, args)
        Next
    End Sub

    Private Shared Function CommandLine(ByVal p As Process) As String
        Try
            ' /proc/<pid>/cmdline separates arguments with NUL characters, so they become spaces
            ' to make one searchable string. A process that has ended or cannot be read gives "",
            ' and so never matches.
            Return IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(ChrW(0), " ")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub VersionWindow_ShowsProductVersionAndCopyright()
        Dim shown As New List(Of String)
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f)
                                                          ' The answerer's callback gets the version window;
                                                          ' it records the three labels, then closes it with
                                                          ' its own button.
                                                          Dim v As HSqlTool.VersionForm = CType(f, HSqlTool.VersionForm)
                                                          shown.AddRange({v.lblProductName.Text, v.lblVersion.Text, v.lblCopyright.Text})
                                                          v.btnClose.PerformClick()
                                                      End Sub)
            Dim frm As HSqlTool.frmMain = OpenMain({"ONE"})
            frm.mnuHelpVersion.PerformClick()
        End Using
        ' The window describes the running program, whose version resource is this.
        Dim running As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Assert.Equal({running.ProductName, running.ProductVersion, running.LegalCopyright}, shown.ToArray())
        ' Separately, HSqlTool.exe's own version resource must carry these fixed values.
        Dim tool As FileVersionInfo = FileVersionInfo.GetVersionInfo(IO.Path.Combine(Folder, "HSqlTool.exe"))
        Assert.Equal({"HSqlTool", "1.0.0", "Copyright (C) Back end"}, {tool.ProductName, tool.ProductVersion, tool.LegalCopyright})
    End Sub
End Class
