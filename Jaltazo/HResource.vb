Option Strict On
Option Explicit On 

Imports System
Imports System.Runtime.InteropServices

Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Reflection

Public Class HResource

    ''' <summary>
    ''' The manifest resource name is ClassName and FileName joined by a dot, so Jaltazo and
    ''' Images.Logo.png give Jaltazo.Images.Logo.png; an unknown name gives a null stream and the
    ''' Bitmap constructor throws.
    ''' </summary>
    Public Shared Function GetResourceBitmap(ByVal FileName As String, Optional ByVal ClassName As String = "Jaltazo") As System.Drawing.Bitmap
        '「アセンブリ名.フォルダ名.ファイル名」
        Dim name As String = ClassName & "." & FileName
        'リソースの読み込み
        Return New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly. _
            GetManifestResourceStream(name))
    End Function

    ''' <summary>
    ''' Same lookup as GetResourceBitmap, but the stream is read as an Icon.
    ''' </summary>
    Public Shared Function GetResourceIcon(ByVal FileName As String, Optional ByVal ClassName As String = "Jaltazo") As System.Drawing.Icon
        '「アセンブリ名.フォルダ名.ファイル名」
        Dim name As String = ClassName & "." & FileName
        'リソースの読み込み
        Return New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly. _
            GetManifestResourceStream(name))
    End Function

End Class
