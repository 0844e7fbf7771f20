' Wraps the standard Windows Forms message boxes and common dialogs in shared one-call helpers
' that return the user's choice. The message helpers differ only in their buttons, default icon
' and caption; the exception overload also appends a CSV line to error.log. The file helpers share
' one filter recipe, with MDB, CSV and text shortcuts that start in the program's folder. The
' folder and colour helpers hand back the path or colour the user picked.
Namespace Forms.Dialog
Public Class HDialog

    <System.ComponentModel.Description("メッセージ表示 OKボタン")> Public Shared Function MessageOK(ByVal Message As String, Optional ByVal Title As String = "") As DialogResult
        Return MessageBox.Show(Message, Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function
    Public Shared Function MessageOKCancel(ByVal message As String, _
    Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
    Optional ByVal title As String = "確認") As DialogResult
        Return MessageBox.Show(message, title, MessageBoxButtons.OKCancel, icon)
    End Function

    Public Shared Function MessageYesNo(ByVal message As String, _
Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
Optional ByVal title As String = "確認") As DialogResult

        Return MessageBox.Show(message, title, MessageBoxButtons.YesNo, icon)
    End Function

    Public Shared Function MessageYesNoCancel(ByVal message As String, _
Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
Optional ByVal title As String = "確認") As DialogResult

        Return MessageBox.Show(message, title, MessageBoxButtons.YesNoCancel, icon)
    End Function

    Public Shared Function MessageError(ByVal Message As String) As DialogResult
        Return MessageBox.Show(Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

    ''' <summary>
    ''' Shows the exception's message, source and stack trace, then appends one line to error.log.
    ''' Any exception along the way is swallowed by the Catch. If the failure comes before the box
    ''' is shown, for example when StackTrace is Nothing because ex was never thrown, the returned
    ''' DialogResult stays None.
    ''' </summary>
    Public Shared Function MessageError(ByVal ex As Exception _
    ) As DialogResult
        Dim errmsg As String = ""
        Dim logmsg As String = ""
        Try
            Dim err As String = ex.StackTrace
            Dim err_cr As String = ""
            ' The prefix is shortened to Root\. err_cr then breaks the line before each "in Root\"
            ' so the file location sits on its own indented line in the box; the log uses err
            ' without that break.
            err = err.Replace("E:\作成中\", "Root\")
            err_cr = err.Replace("in Root\", vbCrLf & "   in Root\")
            errmsg = errmsg & ex.Message & vbCrLf
            errmsg = errmsg & vbCrLf
            errmsg = errmsg & "場所:" & ex.Source & vbCrLf
            errmsg = errmsg & "詳細:" & vbCrLf & err_cr & vbCrLf
            ' Log record: the time, then message, product name, version, exe file name, source and
            ' stack trace, each in double quotes and followed by a comma.
            logmsg = logmsg & Now & ","
            logmsg = logmsg & """" & ex.Message & ""","
            logmsg = logmsg & """" & Application.ProductName & ""","
            logmsg = logmsg & """" & Application.ProductVersion & ""","
            logmsg = logmsg & """" & System.IO.Path.GetFileName(Application.ExecutablePath) & ""","
            logmsg = logmsg & """" & ex.Source & ""","
            logmsg = logmsg & """" & err & ""","

            ' The box is modal, so the log line is written only after the user closes it.
            MessageError = MessageBox.Show(errmsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' error.log is a relative path, so it lands in the current directory; True appends to
            ' it, and the text is written in Shift_JIS.
            Dim sw As New System.IO.StreamWriter("error.log", True, System.Text.Encoding.GetEncoding("Shift_JIS"))
            sw.WriteLine(logmsg)
            sw.Close()
        Catch ex2 As Exception
        End Try
    End Function

    Public Shared Function OpenFile(ByVal FileName As String, ByVal InitDir As String, ByVal Ext As String, _
Optional ByVal FilterTxt As String = "", _
Optional ByVal Title As String = "") As String
        Dim FileOpen As New OpenFileDialog
        FileOpen.FileName = FileName
        FileOpen.InitialDirectory = InitDir
        ' The filter has two entries: the chosen type, then all files. For example, OpenFileCSV
        ' gives カンマ区切りテキストファイル(*.CSV)|*.CSV|すべてのファイル(*.*)|*.* and with FilterTxt empty the label
        ' is the extension itself.
        If FilterTxt = "" Then
            FileOpen.Filter = Ext & "ファイル(*." & Ext & ")|*." & Ext & "|すべてのファイル(*.*)|*.*"
        Else
            FileOpen.Filter = FilterTxt & "ファイル(*." & Ext & ")|*." & Ext & "|すべてのファイル(*.*)|*.*"
        End If
        FileOpen.FilterIndex = 0
        If Title <> "" Then FileOpen.Title = Title
        ' RestoreDirectory puts the process's current directory back after the dialog closes, so
        ' relative paths such as error.log keep their folder.
        FileOpen.RestoreDirectory = True

        If FileOpen.ShowDialog() = DialogResult.OK Then
            Return FileOpen.FileName
        Else
            ' Cancel or closing the dialog gives an empty string, which callers can test for.
            Return ""
        End If
    End Function

    Public Shared Function OpenFileMDB() As String
        Return OpenFile("", Application.StartupPath, "MDB", "MDB", "")
    End Function
    Public Shared Function OpenFileCSV() As String
        Return OpenFile("", Application.StartupPath, "CSV", "カンマ区切りテキスト", "")
    End Function
    Public Shared Function OpenFileTxt() As String
        Return OpenFile("", Application.StartupPath, "Txt", "テキスト", "")
    End Function

    Public Shared Function SaveFile(ByVal FileName As String, ByVal InitDir As String, ByVal Ext As String, _
        Optional ByVal FilterTxt As String = "", _
        Optional ByVal Title As String = "") As String
        Dim FileSave As New SaveFileDialog
        FileSave.FileName = FileName
        FileSave.InitialDirectory = InitDir
        If FilterTxt = "" Then
            FileSave.Filter = Ext & "ファイル(*." & Ext & ")|*." & Ext & "|すべてのファイル(*.*)|*.*"
        Else
            FileSave.Filter = FilterTxt & "ファイル(*." & Ext & ")|*." & Ext & "|すべてのファイル(*.*)|*.*"
        End If
        FileSave.FilterIndex = 0
        If Title <> "" Then FileSave.Title = Title
        FileSave.RestoreDirectory = True

        If FileSave.ShowDialog() = DialogResult.OK Then
            Return FileSave.FileName
        Else
            Return ""
        End If
    End Function

    Public Shared Function SaveFileMDB() As String
        Return SaveFile("", Application.StartupPath, "MDB", "MDB", "")
    End Function
    Public Shared Function SaveFileCSV() As String
        Return SaveFile("", Application.StartupPath, "CSV", "カンマ区切りテキスト", "")
    End Function
    Public Shared Function SaveFileTxt() As String
        Return SaveFile("", Application.StartupPath, "TXT", "テキスト", "")
    End Function

    ''' <summary>
    ''' The helper has the same name as the framework class, hence the fully qualified New below. On
    ''' cancel the result is never assigned, so it returns Nothing rather than the empty string the
    ''' file helpers give.
    ''' </summary>
    Public Shared Function FolderBrowserDialog(ByVal InitDir As String, _
        Optional ByVal title As String = "") As String
        Dim FolderBrowser As New System.Windows.Forms.FolderBrowserDialog
        If title <> "" Then
            FolderBrowser.Description = title
        End If
        FolderBrowser.RootFolder = System.Environment.SpecialFolder.Desktop
        FolderBrowser.SelectedPath = InitDir

        If FolderBrowser.ShowDialog() = DialogResult.OK Then
            FolderBrowserDialog = FolderBrowser.SelectedPath
        End If
    End Function

    ''' <summary>
    ''' SelectColor is ByRef: it seeds the dialog and is overwritten only on OK, so Cancel leaves
    ''' the caller's colour untouched. The returned DialogResult tells which case happened.
    ''' </summary>
    Public Shared Function ColorDialog(ByRef SelectColor As Color) As DialogResult
        Dim dialog As New System.Windows.Forms.ColorDialog()
        dialog.Color = SelectColor
        dialog.AllowFullOpen = True
        dialog.SolidColorOnly = False
        Dim result As DialogResult = dialog.ShowDialog()
        If result = DialogResult.OK Then
            SelectColor = dialog.Color
        End If
        Return result
    End Function
End Class
End Namespace
