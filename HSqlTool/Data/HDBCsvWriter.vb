' Writes the rows of a DataTable to a Shift_JIS text file as comma-separated lines. The
' constructor opens the file, overwriting any existing one. WriteAll emits an optional header line
' of column names, then one line per row of the table's DefaultView, turning each cell into text
' through ConvertObjectToString. Close must be called afterwards to flush and release the file.
' While writing, the Progress event fires whenever the whole-number percentage rises, and errors
' are shown in a dialog rather than thrown.
Imports System.Text
Imports System.IO

Namespace Data
''' <summary>
''' データテーブルからCSV出力を行うクラスです
''' </summary>
Public Class HDBCsvWriter

#Region "Member"
    ''' <summary>Progess</summary>
    Public Event Progress(ByVal Percent As Integer, ByVal RowNumber As Integer)
    Private Writer As StreamWriter
    ''' <summary>ファイル名</summary>
    Public FileName As String
    ''' <summary>ヘッダー出力フラグ</summary>
    Public Header As Boolean = False
    ''' <summary>
    ''' When True, trailing spaces are removed from string cells before the quoting check.
    ''' </summary>
    Public TrimAll As Boolean = False
    ''' <summary>所用時間</summary>
    Public MeasureTime As Single
    ''' <summary>
    ''' Last percentage reported through Progress; reset at the start of each WriteAll so a reused
    ''' writer reports again from zero.
    ''' </summary>
    Private ProgressValue As Integer = 0
#End Region

#Region " New "
    ''' <summary> 
    ''' HDBCsvWriterクラスの新しいインスタンスを初期化します。 
    ''' </summary> 
    ''' <param name="FileNameValue">作成するファイル名</param> 
    ''' <param name="HeaderValue">ヘッダーの出力の有無</param> 
    ''' <remarks>コンストラクタ</remarks> 
    Public Sub New(ByVal FileNameValue As String, Optional ByVal HeaderValue As Boolean = False)
        Try
            FileName = FileNameValue
            Header = HeaderValue
            ' False means an existing file is overwritten, not appended to; if opening fails, the
            ' error is shown and Writer stays Nothing, so later writes and Close end in their own
            ' dialogs.
            Writer = New StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Catch ex As Exception
            Call Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
        End Try
    End Sub

#End Region

#Region " WriteAll "
    ''' <summary> 
    ''' 全てのデータを書き込みます。 
    ''' </summary> 
    ''' <param name="Table">DataTableクラス</param>
    ''' <returns> 処理件数 </returns>
    ''' <remarks>メイン</remarks>
    Public Function WriteAll(ByRef Table As DataTable, _
            Optional ByVal Columns() As String = Nothing) As Integer

        Try

            Dim strText As String
            Dim MaxRecord As Integer
            Dim DoneRecord As Integer
            Dim Index As Integer

            '項目行を出すかどうか
            If Me.Header Then
                ' Column names are joined with commas and, unlike cell text, are never quoted.
                strText = ""

                For i As Integer = 0 To Table.Columns.Count - 1
                    If Not IsDBNull(Table.Columns(i).ColumnName) Then
                        strText += Table.Columns(i).ColumnName
                    End If
                    If i < Table.Columns.Count - 1 Then
                        strText += ","
                    End If

                Next ' i
                Me.Writer.WriteLine(strText)
            End If

            DoneRecord = 0

            'レコード数を取得 (the rows of the view, which are the ones written)
            MaxRecord = Table.DefaultView.Count

            Me.ProgressValue = 0

            ' Iterating the DefaultView means its row filter and sort decide which rows are
            ' written and in what order; an empty view writes no lines and never reaches the
            ' percentage division.
            For i As Integer = 0 To Table.DefaultView.Count - 1

                strText = ""
                DoneRecord += 1

                For j As Integer = 0 To Table.Columns.Count - 1

                    strText += ConvertObjectToString(Table.DefaultView(i).Item(j))

                    If j < Table.Columns.Count - 1 Then
                        strText += ","
                    End If

                Next

                Me.Writer.WriteLine(strText)

                ' Example with 250 rows: row 1 gives CInt(0.4)=0 and no event, row 2 gives
                ' CInt(0.8)=1 and raises Progress(1, 2), row 3 gives 1 again and is skipped, so
                ' there is about one event per percent.
                Index = CInt(DoneRecord * 100 / MaxRecord)
                If Index > Me.ProgressValue Then
                    Me.ProgressValue = Index
                    RaiseEvent Progress(Me.ProgressValue, DoneRecord)
                    ' Lets the UI process pending messages so a progress display can repaint
                    ' during a long export.
                    Application.DoEvents()
                End If

            Next
            ' On an exception the dialog is shown and the function ends without reaching this
            ' Return, yielding 0 even if lines were already written.
            Return DoneRecord

        Catch ex As Exception
            Call Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
        End Try

    End Function
#End Region

#Region " ConvertObjectToString "
    ''' <summary> 
    ''' オブジェクトから文字列へ変換します。 
    ''' </summary> 
    ''' <param name="obj">元となるオブジェクト</param> 
    ''' <returns>変換された文字列</returns> 
    ''' <remarks>補助</remarks> 
    Private Function ConvertObjectToString(ByVal obj As Object) As String
        Dim rtv As String
        Dim ObjectType As Type
        Dim _decimal As Decimal
        Dim _double As Double
        Dim _int32 As Int32
        Dim _byte As Byte
        Dim _guid As Guid

        rtv = ""
        Try

            ' DBNull becomes the null text configured in mdlMain.SetPrm rather than an empty
            ' field.
            If Not IsDBNull(obj) Then
                ObjectType = obj.GetType

                Select Case ObjectType
                    Case Type.GetType("System.String")
                        rtv = CType(obj, String)
                        If TrimAll Then
                            rtv = RTrim(rtv)
                        End If
                        ' A text holding a comma, quote or line break is quoted, its quotes doubled.
                        If rtv.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                            ' Example: a"b,c becomes "a""b,c" with the outer quotes added.
                            rtv = """" & rtv.Replace("""", """""") & """"
                        End If
                    Case Type.GetType("System.DateTime")
                        ' Dates and numbers use ToString with the current culture, so date format
                        ' and decimal separator follow the machine's settings.
                        rtv = CType(obj, Date).ToString
                    Case Type.GetType("System.Decimal")
                        _decimal = CType(obj, Decimal)
                        rtv = _decimal.ToString
                    Case Type.GetType("System.Double")
                        _double = CType(obj, Double)
                        rtv = _double.ToString
                    Case Type.GetType("System.Single")
                        rtv = CType(obj, Single).ToString
                    Case Type.GetType("System.Int32")
                        _int32 = CType(obj, Int32)
                        rtv = _int32.ToString
                    Case Type.GetType("System.Int16")
                        ' A boxed Int16 is widened to Int32 by the VB conversion before
                        ' formatting.
                        _int32 = CType(obj, Int32)
                        rtv = _int32.ToString
                    Case Type.GetType("System.Int64"), Type.GetType("System.Boolean")
                        rtv = obj.ToString
                    ' Byte arrays, and any type not listed before the empty Case Else, leave the
                    ' field empty.
                    Case Type.GetType("System.Byte[]")
                    Case Type.GetType("System.Byte")
                        _byte = CType(obj, Byte)
                        rtv = _byte.ToString
                    Case Type.GetType("System.Guid")
                        _guid = CType(obj, Guid)
                        rtv = _guid.ToString
                    Case Else
                End Select

            Else
                rtv = mdlMain.SetPrm.SaveTextNull
            End If

        Catch ex As Exception
            Call Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
        End Try

        Return rtv
    End Function
#End Region

#Region " Close "
    ''' <summary> 
    ''' ファイルをクローズします。 
    ''' </summary> 
    ''' <remarks>補助(デストラクタ)</remarks> 
    Public Sub Close()

        Try

            ' Closing flushes the StreamWriter's buffer, so lines written before this call may not
            ' be in the file until it runs.
            Me.Writer.Close()

        Catch ex As Exception
            Call Jaltazo.Forms.Dialog.HDialog.MessageError(ex)
        End Try

    End Sub
#End Region

End Class
End Namespace
