''' <summary>
''' Wraps the unlha32 library's single command-line entry point to add files to an LZH archive and
''' to extract them. Pack and UnPack each build a command string from a command letter, a fixed
''' switch set, the archive path, the target directory and the file list. They pass it to Unlha with
''' a 1024-character output buffer. AddQuotesToFN and AddDirSep shape those arguments first. A
''' nonzero return from Unlha, or any exception, makes the call return False, and exceptions are
''' also reported through ErrorDialog.
''' </summary>
Public Class CLha

    '----- API関数宣言 -----  
    Private Declare Function Unlha Lib "unlha32" (ByVal hwnd As Integer, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer

    Public Shared Function Pack(ByRef lnghWnd As Integer, _
                        ByRef strLzhFile As String, _
                        ByRef strDir As String, _
                        ByRef strFiles As String) As Boolean

        Dim intRc As Integer
        Dim strCmdLine As String
        Dim strParam As String
        Dim strFunc As String
        Dim strResult As Compatibility.VB6.FixedLengthString

        Try
            strResult = New Compatibility.VB6.FixedLengthString(1024)

            ' 圧縮 
            strFunc = "u"
            strParam = "-a1 -r2 -jp1 -o2"
            ' Example: archive C:\a b.lzh, directory C:\work and files *.txt give the command u
            ' -a1 -r2 -jp1 -o2 "C:\a b.lzh" C:\work\ *.txt followed by a trailing space.
            strCmdLine = strFunc & " " & strParam & " " _
                            & AddQuotesToFN(strLzhFile) & " " _
                            & AddQuotesToFN(AddDirSep(strDir)) & " " _
                            & AddQuotesToFN(strFiles) & " "

            intRc = Unlha(lnghWnd, strCmdLine, strResult.Value, Len(strResult.Value))

            If intRc <> 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Call ErrorDialog.MessageError(ex)
            Return False
        End Try

    End Function

    Public Shared Function UnPack(ByRef lnghWnd As Integer, _
       ByRef strLzhFile As String, _
       ByRef strDir As String, _
       ByRef strFiles As String) As Boolean

        Dim intRc As Integer
        Dim strCmdLine As String
        Dim strParam As String
        Dim strFunc As String
        Dim strResult As Compatibility.VB6.FixedLengthString

        Try

            strResult = New Compatibility.VB6.FixedLengthString(1024)

            ' 解凍
            strFunc = "e"
            strParam = "-a1 -x1 -l1 -jp1 -m1 -c0 -jf0"
            strCmdLine = strFunc & " " & strParam & " " _
                            & AddQuotesToFN(strLzhFile) & " " _
                            & AddQuotesToFN(AddDirSep(strDir)) & " " _
                            & AddQuotesToFN(strFiles) & " "

            intRc = Unlha(lnghWnd, strCmdLine, strResult.Value, Len(strResult.Value))

            If intRc <> 0 Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Call ErrorDialog.MessageError(ex)
            Return False
        End Try
    End Function


    Public Shared Function AddQuotesToFN(ByVal strFileName As String) As String

        ' InStr returns a position, so the Or of the two results is nonzero, hence True, when
        ' either character occurs anywhere; other names pass through unquoted.
        If InStr(strFileName, " ") Or InStr(strFileName, ",") Then
            AddQuotesToFN = """" & strFileName & """"
        Else
            AddQuotesToFN = strFileName
        End If

    End Function
    Public Shared Function AddDirSep(ByRef strPathName As String) As String

        ' Trailing spaces are removed first, so "C:\work " becomes "C:\work\" and "C:\work\" stays
        ' as it is.
        If Microsoft.VisualBasic.Right(RTrim(strPathName), 1) <> "\" Then
            AddDirSep = RTrim(strPathName) & "\"
        Else
            AddDirSep = RTrim(strPathName)
        End If

    End Function
End Class
