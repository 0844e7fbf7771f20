Option Strict On
Option Explicit On 

Imports System
Imports System.Runtime.InteropServices

Imports System.IO
Imports System.Xml.Serialization
Imports System.Globalization
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Text
Imports System.ComponentModel

#Region " HStringクラス - 文字列にまつわる処理を集めたクラス "

''' <summary>
''' 文字列にまつわる処理をスタティック メソッドでまとめたクラス
''' </summary>
Public Class HString

#Region " メソッド "

    ''' <summary>
    ''' Mid関数のバイト版
    ''' </summary>
    ''' <param name="Value">部分的に取得する文字列値</param>
    ''' <param name="Start">バイト位置が1である部分文字列の取得開始位置</param>
    ''' <param name="Length">部分文字列の取得したいバイト数</param>
    ''' <returns>部分文字列</returns>
    Public Shared Function MidB(ByVal Value As String, ByVal Start As Integer, Optional ByVal Length As Integer = -1) As String
        ' 文字列をバイト配列に変換
        Dim lvBytes As Byte() = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(Value)
        ' Shift_JIS counts ASCII and half-width katakana as one byte and other Japanese characters
        ' as two, e.g. "aあb" is 4 bytes.
        Dim lvEncoding As System.Text.Encoding
        Dim lvStr As String = Value
        lvEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ' 取得したいバイト数が指定されていない場合
        If Length = -1 Then
            ' Length is -1 in this branch, so the test holds for every string and the whole tail
            ' from Start is decoded.
            If lvBytes.GetUpperBound(0) + 1 > Length Then
                ' 開始位置から末尾までのShift_JISの文字列を返す
                lvStr = lvEncoding.GetString(lvBytes, Start - 1, lvBytes.Length - (Start - 1))
            End If
            ' 取得したいバイト数が指定されている場合
        Else
            ' 開始位置から末尾までが取得したいバイト数に満たない場合は、末尾までを返す
            Dim lvEnd As Integer = Start - 1 + Math.Min(Length, lvBytes.Length - (Start - 1))
            ' 末尾が全角文字の途中にかかる場合は、その文字を含めない
            Dim lvWhole As Integer = 0
            ' lvWhole counts whole characters' bytes from the start of Value and stops before the
            ' one that would pass lvEnd; "aあb" with Start 1 and Length 2 gives lvEnd 2, lvWhole 1
            ' and "a", dropping the split "あ".
            For Each lvChar As Char In Value
                If lvWhole + lvEncoding.GetByteCount(lvChar) > lvEnd Then Exit For
                lvWhole += lvEncoding.GetByteCount(lvChar)
            Next
            ' The count is measured from Start; "aあb" with Start 2 and Length 2 gives lvEnd 3,
            ' lvWhole 3 and the two bytes of "あ".
            lvStr = lvEncoding.GetString(lvBytes, Start - 1, lvWhole - (Start - 1))
        End If

        Return lvStr

    End Function

    ''' <summary>
    ''' Len関数のバイト版
    ''' </summary>
    ''' <param name="Value">文字列値</param>
    ''' <returns>文字列のバイト数</returns>
    Public Shared Function LenB(ByVal Value As String) As Integer
        ' Code page 932 is the Windows Japanese code page that the other methods select by the
        ' name Shift_JIS, so "aあ" gives 3.
        Return System.Text.Encoding.GetEncoding(932).GetByteCount(Value)
    End Function

    ''' <summary>
    ''' 半角文字であることをチェックします
    ''' </summary>
    ''' <param name="Value">チェックする文字列</param>
    ''' <returns>すべての文字が半角文字である場合True、そうでない場合Falseを返却します。</returns>
    Public Shared Function IsHankaku(ByVal Value As String) As Boolean
        Try
            Dim lvCodePage As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
            ' A string is half-width exactly when each character encodes to one byte, so the byte
            ' count equals the character count: "ｱ1" gives True, "aあ" gives 3 against 2 and False,
            ' and an empty string gives True.
            Dim lvByte As Integer = lvCodePage.GetByteCount(Value)
            Dim lvLen As Integer = Value.Length
            If lvByte = lvLen Then Return True
        Catch ex As Exception
            ' A Nothing Value makes GetByteCount throw; the error is shown and False is returned.
            Forms.Dialog.HDialog.MessageError(ex)
            Return False
        End Try
        Return False

    End Function

    ''' <summary>
    ''' 文字列の前後にあるDoubleQuotationを取り除きます。
    ''' </summary>
    ''' <param name="Value">取り除きたい文字列</param>
    ''' <returns>取り除きたい文字列</returns>
    <Description("メッセージ表示 OKボタン")> _
    Public Shared Function RemoveDoubleQuotation(ByVal Value As String) As String
        Dim ret As String = Value
        Try
            ' Trim removes every leading and trailing quote, not just one pair, while inner quotes
            ' stay; a Nothing Value throws here and yields an empty string.
            ret = Value.Trim(""""c)
        Catch ex As Exception
            ret = ""
        End Try

        Return ret
    End Function

#End Region

End Class

#End Region

#Region " シリアライズ Class "

''' <summary>
''' クラスをシリアライズしたり戻したりします。
''' </summary>
Public Class HSerialize

    ''' <summary>
    ''' シリアライズする
    ''' </summary>
    ''' <param name="HClass">シリアライズするクラス(HXXX)</param>
    ''' <param name="FileName">シリアライズした結果を格納するファイル名(.xml)</param>
    ''' <returns>Nothingを返却します。</returns>
    ''' <remarks>
    ''' 引数"HClass"をシリアライズし、Settingフォルダーの引数FileNameで生成するファイルに格納します。
    ''' </remarks>
    Public Shared Function Serialize(ByVal HClass As Object, ByVal FileName As String) As Object

        ' Declared outside the Try so the Catch can close a writer that opened before the failure
        ' and release the file.
        Dim st As StreamWriter = Nothing
        Try
            Dim SettingFolder As String = Jaltazo.HEnvironment.GetSettingFolder()
            If System.IO.Directory.Exists(SettingFolder) = False Then System.IO.Directory.CreateDirectory(SettingFolder)
            ' GetSettingFolder already ends in a backslash, so FileName must be a bare name; False
            ' overwrites any existing file.
            st = New StreamWriter(SettingFolder + FileName, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            ' The serializer is built from the runtime type, so the object's actual class is
            ' written; that class needs a public parameterless constructor.
            Dim sr As New XmlSerializer(HClass.GetType())
            sr.Serialize(st, HClass)
            st.Close()
        Catch ex As Exception
            If st IsNot Nothing Then st.Close()
            ' Failures are shown but not rethrown, and the function returns Nothing on every path,
            ' so the result carries no success flag.
            Forms.Dialog.HDialog.MessageError(ex)
        End Try

    End Function

    ''' <summary>
    ''' HXXXクラスに戻す
    ''' </summary>
    ''' <param name="HClass">戻したあとのクラスを格納する変数</param>
    ''' <param name="FileName">戻すファイル(.xml)。ディレクトリは含みません。</param>
    ''' <returns>Nothingを返却します。</returns>
    ''' <remarks>
    ''' 引数"FileName"をなどからデシリアライズを行い引数"Hclass"に返却します。返却されるクラスはシリアライズを行ったクラスと同様です。(HXXX)
    ''' </remarks>
    Public Shared Function Deserialize(ByRef HClass As Object, ByVal FileName As String) As Object

        ' settingフォルダーを取得
        Dim SettingFolder As String = Jaltazo.HEnvironment.GetSettingFolder()

        ' Uses the same folder and name rule as Serialize; a missing file leaves HClass exactly as
        ' passed, so callers keep their defaults.
        Dim FullFilePath As String = SettingFolder + FileName
        If System.IO.File.Exists(FullFilePath) Then

            Dim st As StreamReader = Nothing
            Try
                st = New StreamReader(FullFilePath, System.Text.Encoding.GetEncoding("Shift_JIS"))
                ' HClass must already hold an instance of the expected type, because its runtime
                ' type selects the serializer; a Nothing HClass throws here.
                Dim sr As New XmlSerializer(HClass.GetType())
                ' Replaces the caller's variable with a new object instead of filling the one
                ' passed in; the Shift_JIS reader matches how Serialize wrote the file.
                HClass = sr.Deserialize(st)
                st.Close()
            Catch ex As Exception
                If st IsNot Nothing Then st.Close()
                Forms.Dialog.HDialog.MessageError(ex)
            End Try

        End If

    End Function

    ''' <summary>
    ''' HDatabaseをシリアライズします
    ''' </summary>
    ''' <param name="HClass">シリアライズするクラス</param>
    ''' <param name="FileName">シリアライズ先ファイル名</param>
    ''' <param name="Key">パスワード暗号化key</param>
    Public Shared Function SerializeDB(ByVal HClass As Jaltazo.Parameter.HDatabase, ByVal FileName As String, Optional ByVal Key As String = "hksv") As Object
        Try
            ' パスワードを暗号化してシリアライズ (the caller's object keeps the plain password)
            Dim lvPassword As String = HClass.Password
            ' If encryption fails, EncryptString returns an empty string, and that is what gets
            ' saved as the password.
            HClass.Password = EncryptString(lvPassword, Key)
            Serialize(HClass, FileName)
            ' Serialize handles its own errors, so this restore runs even when the write failed.
            HClass.Password = lvPassword
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' HDatabaseをデシリアライズします
    ''' </summary>
    ''' <param name="HClass">デシリアライズクラス返却先</param>
    ''' <param name="FileName">デシリアライズファイル名</param>
    ''' <param name="Key">パスワード暗号化key</param>
    Public Shared Function DeserializeDB(ByRef HClass As Parameter.HDatabase, ByVal FileName As String, Optional ByVal Key As String = "hksv") As Object
        Try
            ' Option Strict On forbids passing the HDatabase variable to a ByRef Object parameter,
            ' so it goes through an Object local and is cast back.
            Dim lvObj As Object = HClass
            Deserialize(lvObj, FileName)
            HClass = CType(lvObj, Parameter.HDatabase)
            ' デシリアライズして、パスワードを取り出して復号
            If Trim(HClass.Password) <> "" Then
                HClass.Password = DecryptString(HClass.Password, Key)
            End If
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' 文字列を暗号化する
    ''' </summary>
    ''' <param name="str">暗号化文字列</param>
    ''' <param name="key">暗号化key</param>
    ''' <returns>暗号化された文字列</returns>
    Public Shared Function EncryptString(ByVal str As String, ByVal key As String) As String
        Dim retStr As String
        Try
            ' DES works on 8-byte blocks and adds padding at the final flush, so 5 UTF-8 bytes
            ' encrypt to 8 bytes and then to 12 Base64 characters.
            Dim bytesData, bytesKey, bytesEncrypted As Byte()
            Dim encryptor As ICryptoTransform

            ' バイトシーケンスに変換
            bytesData = System.Text.Encoding.UTF8.GetBytes(str)

            ' 暗号化オブジェクトプロバイダの作成（デフォルトはDESCryptoServiceProvider）
            Dim cp As New System.Security.Cryptography.DESCryptoServiceProvider()

            ' キーをbytes配列で作成
            bytesKey = System.Text.Encoding.UTF8.GetBytes(key)

            ' 長さに合わせてサイズ変更（この処理はカスタマイズ）
            cp.Key = ResizeBytesArray(bytesKey, cp.Key.Length)
            ' Key and IV both come from the same UTF-8 key bytes resized to DES's 8-byte lengths,
            ' so DecryptString rebuilds identical values from the key string alone.
            cp.IV = ResizeBytesArray(bytesKey, cp.IV.Length)
            ' メモリストリームの作成
            Dim ms As New System.IO.MemoryStream()
            ' 暗号変換オブジェクトの作成
            encryptor = cp.CreateEncryptor()
            ' 暗号変換ストリームの作成
            Dim cs As New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
            ' 書き込み
            cs.Write(bytesData, 0, bytesData.Length)
            ' (パディング処理が行われる)
            cs.FlushFinalBlock()

            ' 暗号化されたデータを取得
            bytesEncrypted = ms.ToArray()
            ' 後始末
            cs.Close()
            ms.Close()

            ' Base64 lets the ciphertext be stored as text in the XML settings file.
            retStr = Convert.ToBase64String(bytesEncrypted)
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
            ' Any failure yields an empty string after the error is shown.
            Return ""
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' 文字列を復号する
    ''' </summary>
    ''' <param name="str">復号したい文字列</param>
    ''' <param name="key">暗号化key</param>
    ''' <returns>復号された文字列</returns>
    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
        Dim retStr As String
        Try
            ' Input must be Base64 produced by EncryptString with the same key; bad Base64 or a
            ' mismatched ciphertext raises an exception, which is shown and gives an empty string.
            Dim bytesData, bytesKey As Byte()
            Dim decryptor As ICryptoTransform

            ' 暗号化オブジェクトプロバイダの作成（デフォルトはDESCryptoServiceProvider）
            Dim cp As New System.Security.Cryptography.DESCryptoServiceProvider()
            ' キーをbytes配列で作成
            bytesKey = System.Text.Encoding.UTF8.GetBytes(key)
            ' 長さに合わせてサイズ変更（この処理はカスタマイズ）
            cp.Key = ResizeBytesArray(bytesKey, cp.Key.Length)
            ' Must derive Key and IV exactly as EncryptString does, or the bytes will not decrypt.
            cp.IV = ResizeBytesArray(bytesKey, cp.IV.Length)
            ' バイトシーケンスに変換
            bytesData = System.Convert.FromBase64String(str)

            ' メモリストリームの作成
            Dim ms As New System.IO.MemoryStream(bytesData)
            ' 復号オブジェクトの作成
            decryptor = cp.CreateDecryptor()
            ' 暗号化ストリームの作成
            Dim cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
            ' すべて読み込む
            Dim sr As New System.IO.StreamReader(cs, System.Text.Encoding.UTF8)
            ' StreamReaderで読む
            retStr = sr.ReadToEnd()

            ' 後始末
            sr.Close()
            cs.Close()
            ms.Close()

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
            Return ""
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' バイト配列のバイト数変更
    ''' </summary>
    ''' <param name="bytes">変更したいバイト列</param>
    ''' <param name="newSize">新しいサイズ</param>
    ''' <returns>新しいサイズに変更されたバイト列</returns>
    Private Shared Function ResizeBytesArray(ByVal bytes() As Byte, ByVal newSize As Integer) As Byte()
        ' Elements start at zero, so any position not written below stays zero.
        Dim newBytes(newSize - 1) As Byte

        Try
            ' A short key is copied to the front and padded with zeros, e.g. 4 bytes into 8 gives
            ' k0 k1 k2 k3 0 0 0 0.
            If bytes.Length < newSize Then

                ' 新しい配列の方が大きい場合

                Dim i As Integer
                For i = 0 To bytes.Length - 1
                    newBytes(i) = bytes(i)
                Next

            Else

                ' 新しい配列の方が小さい場合

                Dim i As Integer = 0
                Dim j As Integer
                For j = newSize To bytes.Length - 1
                    newBytes(i) = newBytes(i) Xor bytes(j)
                    i = i + 1
                    ' i wraps to 0 so the folded bytes cycle over the new array.
                    If i >= newBytes.Length Then i = 0
                Next
            End If
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try

        Return newBytes
    End Function

End Class

#End Region

#Region " HDateTimeクラス - 日付時刻関数クラス "

''' <summary>
''' 日付時刻にまつわる処理のクラス
''' </summary>
Public Class HDateTime

    ''' <summary>
    ''' DotNetの日付をICUBEの日付形式に変換
    ''' </summary>
    ''' <param name="Value">日付</param>
    ''' <returns>日付に対応するICUBEの日付</returns>
    <Description("DotNetの日付をICUBEの日付形式に変換")> _
    Public Shared Function DateToIcube(ByVal Value As Date) As Short
        Dim lvRet As Short
        ' ToOADate counts days as a Double with the time of day as the fraction; Floor drops the
        ' time before the offset is subtracted, so 32875.75 becomes 1.
        Dim lvDate As Double = Value.ToOADate()
        ' CShort throws OverflowException when the difference falls outside the Short range.
        lvRet = CShort(Math.Floor(lvDate) - 32874)

        Return lvRet
    End Function

    ''' <summary>
    ''' ICUBEの日付形式をDotNetの日付に変換
    ''' </summary>
    ''' <param name="Value">ICUBEの日付形式の数値</param>
    ''' <returns>数値に対応する日付</returns>
    <Description("ICUBEの日付形式をDotNetの日付に変換")> _
    Public Shared Function IcubeToDate(ByVal Value As Short) As Date
        Dim lvRet As Date
        ' Value is widened to Integer before adding, so the sum cannot overflow Short; the
        ' resulting date has no time of day.
        Dim lvDate As Double = Value + 32874
        lvRet = Date.FromOADate(lvDate)

        Return lvRet
    End Function

    <Description("和暦取得  例：平成15のとき平成")> _
    Public Shared Function GetWarekiName(ByVal Value As Date) As String
        Dim JpnCalendar As New CultureInfo("ja-JP", True)
        ' The culture needs JapaneseCalendar for gg to give a Japanese era name; dates before the
        ' earliest era it supports make ToString throw.
        JpnCalendar.DateTimeFormat.Calendar = New JapaneseCalendar()
        Return Value.ToString("gg", JpnCalendar)
    End Function

    <Description("和暦年取得  例：平成15のとき15")> _
    Public Shared Function GetWarekiYear(ByVal Value As Date) As String
        Dim JpnCalendar As New CultureInfo("ja-JP", True)
        JpnCalendar.DateTimeFormat.Calendar = New JapaneseCalendar()
        ' Returns the year within the era as text, not as a number.
        Return Value.ToString("yy", JpnCalendar)
    End Function

    <Description("曜日の文字列を取得します。")> _
    Public Shared Function DayOfWeekString(ByVal Value As Date) As String
        Dim lvRet As String = ""

        ' Each DayOfWeek value has a case, so the empty default is never returned for a real date.
        Select Case Value.DayOfWeek
            Case DayOfWeek.Sunday
                lvRet = "日曜"
            Case DayOfWeek.Monday
                lvRet = "月曜"
            Case DayOfWeek.Tuesday
                lvRet = "火曜"
            Case DayOfWeek.Wednesday
                lvRet = "水曜"
            Case DayOfWeek.Thursday
                lvRet = "木曜"
            Case DayOfWeek.Friday
                lvRet = "金曜"
            Case DayOfWeek.Saturday
                lvRet = "土曜"
        End Select

        Return lvRet
    End Function

    ''' <summary>
    ''' DateValueで指定した１の月なら、前月の締め明けの日の配列、２の月なら、当月の締め翌日からの日の配列を返却します。
    ''' </summary>
    ''' <param name="DateValue">任意の日付</param>
    ''' <param name="Shimebi">締日</param>
    ''' <param name="FirstDay">指定した月が１の場合、前月の締め明けの日、２の月なら、当月の締め翌日からの日を返却します。</param>
    ''' <param name="EndDay">指定した月が１の場合、前月の締日、２の月なら、当月の月末日を返却します。</param>
    ''' <param name="AddMonth">指定した月に加算する月値</param>
    Public Shared Function GetShimebiFirstEndDay(ByVal DateValue As Date, ByVal Shimebi As Integer, ByRef FirstDay As Date, ByRef EndDay As Date, Optional ByVal AddMonth As Integer = 0) As Object

        ' Both ends come from the same month-shifted date, so AddMonth -1 yields the previous
        ' month's period; AddMonths keeps the day valid, so a 31st shifted into a 30-day month
        ' becomes the 30th.
        FirstDay = ShimebiFirstDay(DateValue.AddMonths(AddMonth), Shimebi) '月初
        EndDay = ShimebiEndDay(DateValue.AddMonths(AddMonth), Shimebi)     '月末

    End Function

    ''' <summary>
    ''' Yearで指定した年のmonthの月なら、前月の締め明けの日の配列、２の月なら、当月の締め翌日からの日の配列を返却します。
    ''' </summary>
    ''' <param name="Year">任意の年</param>
    ''' <param name="Month">任意の月</param>
    ''' <param name="Day">任意の日（末日検索で必要）</param>
    ''' <param name="Shimebi">締日</param>
    ''' <param name="FirstDay">指定した月が１の場合、前月の締め明けの日、２の月なら、当月の締め翌日からの日を返却します。</param>
    ''' <param name="EndDay">指定した月が１の場合、前月の締日、２の月なら、当月の月末日を返却します。</param>
    ''' <param name="AddMonth">指定した月に加算する月値</param>
    Public Shared Function GetShimebiFirstEndDay(ByVal [Year] As Integer, ByVal Month As Integer, ByVal Day As Integer, ByVal Shimebi As Integer, ByRef FirstDay As Date, ByRef EndDay As Date, Optional ByVal AddMonth As Integer = 0) As Object

        ' DateSerial normalizes out-of-range parts, so Day 0 means the last day of the previous
        ' month.
        Call GetShimebiFirstEndDay(DateSerial([Year], Month, Day), Shimebi, FirstDay, EndDay, AddMonth)

    End Function


    ''' <summary>
    ''' DateValueを含む月の締め明け日を返却します。
    ''' </summary>
    ''' <param name="DateValue">指定された月の任意の日</param>
    ''' <param name="Shimebi">締日</param>
    ''' <returns>DateValueの月の月初を返却します。</returns>
    Public Shared Function ShimebiFirstDay(ByVal DateValue As Date, ByVal Shimebi As Integer) As Date

        ' Shimebi 31 means closing at month end, and the period runs from the 1st to the last day
        ' of DateValue's month.
        If Shimebi = 31 Then
            ' 末締めの場合
            Return DateSerial(DateValue.Year, DateValue.Month, 1) '月初
        Else
            ' Otherwise the period starts the day after the previous month's closing day, e.g.
            ' Shimebi 20 and any March day give 21 February; month 0 becomes December of the prior
            ' year.
            Return DateSerial(DateValue.Year, DateValue.Month - 1, Shimebi + 1) '月初
        End If

    End Function

    ''' <summary>
    ''' DateValueを含む月の締日を返却します。
    ''' </summary>
    ''' <param name="DateValue">指定された月内の任意の日付</param>
    ''' <param name="Shimebi">締日</param>
    ''' <returns>DateValueの月の末日を返却します。</returns>
    Public Shared Function ShimebiEndDay(ByVal DateValue As Date, ByVal Shimebi As Integer) As Date

        ' For month end, Month + 1 of 13 rolls into January, and stepping back one day gives the
        ' month's last day, such as 29 February in a leap year.
        If Shimebi = 31 Then
            ' 末締めの場合
            Return DateSerial(DateValue.Year, DateValue.Month + 1, 1).AddDays(-1) '月末
        Else
            ' Ends on the closing day of DateValue's own month, e.g. 20 March, completing the
            ' period from 21 February to 20 March.
            Return DateSerial(DateValue.Year, DateValue.Month, Shimebi) '月末
        End If

    End Function

End Class

#End Region
