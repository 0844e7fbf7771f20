''' <summary>
''' システム環境を扱うクラス
''' </summary>
Public Class HEnvironment

#Region " 定数 "

    ''' <summary>
    ''' フォルダータイプ
    ''' </summary>
    Public Enum FolderTypes
        ''' <summary>
        ''' Binフォルダー
        ''' </summary>
        Bin

        ''' <summary>
        ''' Backupフォルダー
        ''' </summary>
        Backup

        ''' <summary>
        ''' Setupフォルダー
        ''' </summary>
        Setup

        ''' <summary>
        ''' Workフォルダー
        ''' </summary>
        Work

        ''' <summary>
        ''' Exportフォルダー
        ''' </summary>
        ExportFolder

        ''' <summary>
        ''' マイドキュメント
        ''' </summary>
        PC_MyDocuments
    End Enum

#End Region

#Region " メソッド "

    ''' <summary>
    ''' Settingフォルダーの絶対パスを返します。
    ''' 該当する環境フォルダが存在しない場合は作成します。
    ''' </summary>
    ''' <returns>Settingフォルダーの絶対パス</returns>
    ''' <remarks>"Setting"フォルダーの絶対パスを返きます、該当する環境フォルダが存在しない場合は作成します。</remarks>
    Public Shared Function GetSettingFolder(Optional ByVal CreateFolder As Boolean = True) As String
        ' StartupPath has no trailing separator, so relative Uri resolution replaces its last
        ' segment: a startup folder C:\App\Bin yields C:\App\Setting, a sibling rather than a
        ' child.
        Dim projectPath As New Uri(System.Windows.Forms.Application.StartupPath)
        Dim folderPath As New Uri(projectPath, ".\Setting")
        ' LocalPath turns the file Uri back into a Windows path; the added backslash lets callers
        ' such as HSerialize append a bare file name.
        Dim ret As String = folderPath.LocalPath + "\"

        ' And evaluates both operands; the folder is created only when it is missing and
        ' CreateFolder is True, which is the default here but not in GetEnvironmentFolder.
        If System.IO.Directory.Exists(ret) = False _
            And CreateFolder Then
            System.IO.Directory.CreateDirectory(ret)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Envirionment固定フォルダーの絶対パスを返します。
    ''' 該当する環境フォルダが存在しない場合は作成します。
    ''' </summary>
    ''' <param name="folderType">フォルダータイプ</param>
    ''' <returns>Binフォルダーなどの既定のフォルダーへの絶対パス</returns>
    ''' <remarks>引数folderTypeが"Bin"の時"Bin"フォルダーの絶対パスを返します、該当する環境フォルダが存在しない場合は作成します。</remarks>
    Public Shared Function GetEnvironmentFolder(ByVal folderType As FolderTypes, Optional ByVal CreateFolder As Boolean = False) As String
        Dim projectPath As New Uri(System.Windows.Forms.Application.StartupPath)
        Dim folderPath As Uri

        Select Case folderType
            Case FolderTypes.Bin
                ' Each relative folder resolves the same way as Setting, beside the startup folder
                ' rather than inside it.
                folderPath = New Uri(projectPath, ".\Bin")

            Case FolderTypes.Backup
                folderPath = New Uri(projectPath, ".\Backup")

            Case FolderTypes.Setup
                folderPath = New Uri(projectPath, ".\Setup")

            Case FolderTypes.Work
                folderPath = New Uri(projectPath, ".\Work")

            Case FolderTypes.ExportFolder
                folderPath = New Uri(projectPath, ".\Export")

            Case FolderTypes.PC_MyDocuments
                ' An absolute path, so it does not depend on the startup folder.
                folderPath = New Uri(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))

            Case Else
                ' Reached only for a value cast from an integer outside the enum; it returns an
                ' empty string with no trailing backslash.
                Return ""

        End Select

        Dim ret As String = folderPath.LocalPath + "\"

        If System.IO.Directory.Exists(ret) = False _
            And CreateFolder Then
            System.IO.Directory.CreateDirectory(ret)
        End If

        Return ret

    End Function

#End Region

End Class
