Option Strict On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Saves an object by serializing it with BinaryFormatter and then DES-encrypting it, and loads it
''' back the reverse way. The stored file name is relative, so it resolves against the current
''' directory.
''' </summary>
<Serializable()> Public Class SerializeEx
    'オプションファイル名
    Public Const OPTION_FILE_NAME As String = "HMenu.BIN"

    ''' <summary>
    ''' Decrypts the stored file into a temporary file, deserializes that into obj, and then deletes
    ''' the temporary file. Returns False, leaving obj unchanged, when the stored file does not
    ''' exist.
    ''' </summary>
    Public Shared Function LoadFile(ByRef obj As Object) As Boolean
        Try
            'ファイルがない場合は初期値
            If IO.File.Exists(OPTION_FILE_NAME) = False Then Return False
            ' GetTempFileName creates an empty file. DecryptFile then overwrites it through
            ' FileMode.Create.
            Dim FilePath As String = Path.GetTempFileName
            DecryptFile(OPTION_FILE_NAME, FilePath, "YOUR_ENCRYPTION_KEY")
            obj = LoadFromBinaryFile(FilePath)
            IO.File.Delete(FilePath)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
            Return False
        End Try

        ' A file that could not be decrypted or read back has shown its error and gives Nothing.
        Return obj IsNot Nothing

    End Function

    ''' <summary>
    ''' Uses the steps of LoadFile in reverse: serialize to a temporary file, then encrypt it into
    ''' OPTION_FILE_NAME. Errors are shown and not thrown, so the caller gets no failure signal.
    ''' </summary>
    Public Shared Sub SaveFile(ByVal obj As Object)
        Try
            Dim FilePath As String = Path.GetTempFileName
            SaveToBinaryFile(obj, FilePath)
            ' This key string must match the one LoadFile passes, or decryption will not reproduce
            ' the serialized bytes.
            EncryptFile(FilePath, OPTION_FILE_NAME, "YOUR_ENCRYPTION_KEY")
            IO.File.Delete(FilePath)
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing after showing the error when the file cannot be opened or deserialized. The
    ''' stream is closed on both paths.
    ''' </summary>
    Public Shared Function LoadFromBinaryFile(ByVal path As String) As Object
        Dim fs As FileStream = Nothing
        Try
            fs = New FileStream(path, FileMode.Open, FileAccess.Read)
            Dim bf As New BinaryFormatter
            Dim obj As Object = bf.Deserialize(fs)
            fs.Close()
            Return obj
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            ErrorDialog.MessageError(ex)
        End Try
        Return Nothing
    End Function

    Public Shared Sub SaveToBinaryFile(ByVal obj As Object, ByVal path As String)
        Try
            ' FileMode.Create truncates an existing file, so a smaller object leaves no old bytes
            ' behind it.
            Dim fs As New FileStream(path, FileMode.Create, FileAccess.ReadWrite)
            Dim bf As New BinaryFormatter
            bf.Serialize(fs, obj)
            fs.Close()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole input into memory first, so its length must fit in an Integer.
    ''' </summary>
    Public Shared Sub EncryptFile(ByVal inputName As String, ByVal outputFile As String, ByVal key As String)
        Try
            '元のファイルを読み込む
            Dim fs As New FileStream(inputName, FileMode.Open, FileAccess.Read)
            ' An upper bound of Length minus 1 gives exactly Length elements, and a 0-byte file
            ' gives an empty array.
            Dim data(CInt(fs.Length) - 1) As Byte
            fs.Read(data, 0, data.Length)
            fs.Close()
            'DESCryptoServiceProviderオブジェクトの作成
            Dim des As New DESCryptoServiceProvider()
            ' Key and IV are both derived from these UTF-8 bytes, each resized to the length the
            ' DES provider reports.
            Dim bk As Byte() = Encoding.UTF8.GetBytes(key)
            'Keyの設定
            des.Key = ResizeBytesArray(bk, des.Key.Length)
            'Vector（IV）の設定
            des.IV = ResizeBytesArray(bk, des.IV.Length)
            '出力ファイル
            Dim outFs As New FileStream(outputFile, FileMode.Create, FileAccess.ReadWrite)
            '暗号化オブジェクト
            Dim enc As ICryptoTransform = des.CreateEncryptor()
            'CryptStreamオブジェクト
            Dim cs As New CryptoStream(outFs, enc, CryptoStreamMode.Write)
            '内容を書き込む
            cs.Write(data, 0, data.Length)
            'すべての処理が終了
            cs.Close()
            ' outFs is closed only after cs, because closing the CryptoStream writes the final
            ' padded block into it.
            outFs.Close()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors EncryptFile with the same key and IV derivation. CopyTo streams the decrypted bytes
    ''' straight to the output file without holding them all in memory.
    ''' </summary>
    Public Shared Sub DecryptFile(ByVal inputName As String, ByVal outputName As String, ByVal key As String)
        Try
            Dim des As New DESCryptoServiceProvider()
            Dim bk As Byte() = Encoding.UTF8.GetBytes(key)
            '秘密鍵の指定
            des.Key = ResizeBytesArray(bk, des.Key.Length)
            'Vector（IV）の設定
            des.IV = ResizeBytesArray(bk, des.IV.Length)
            '入力ファイル
            Dim fs As New FileStream(inputName, FileMode.Open, FileAccess.Read)
            Dim dec As ICryptoTransform = des.CreateDecryptor()
            'CryptStreamオブジェクト
            Dim cs As New CryptoStream(fs, dec, CryptoStreamMode.Read)
            '出力ファイル (the decrypted bytes are the serializer's binary output and are copied as they are)
            Dim outFs As New FileStream(outputName, FileMode.Create, FileAccess.Write)
            'データを最後まで読み取る

            cs.CopyTo(outFs)
            outFs.Flush()
            'リソース解放
            outFs.Close()
            cs.Close()
            fs.Close()
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an array of exactly newSize bytes built from bytes. Shorter input is copied to the
    ''' front and the rest stays 0, so 5 input bytes for an 8-byte key leave positions 5 to 7 at 0.
    ''' </summary>
    Private Shared Function ResizeBytesArray( _
     ByVal bytes As Byte(), _
     ByVal newSize As Integer) As Byte()

        Dim newBytes(newSize - 1) As Byte
        Dim i As Integer

        Try

            If bytes.Length < newSize Then
                '新しい配列のほうが大きい場合
                For i = 0 To bytes.Length - 1
                    newBytes(i) = bytes(i)
                Next
            Else
                'データを再利用して、大きさを縮める
                Dim j As Integer
                j = 0
                For i = newSize To bytes.Length - 1
                    newBytes(j) = newBytes(j) Xor bytes(i)
                    j += 1
                    ' j wraps back to 0 at the end of newBytes, so input much longer than newSize
                    ' keeps folding over the start of the array.
                    If j >= newBytes.Length Then j = 0
                Next
            End If
        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
        Return newBytes

    End Function

End Class
