' Loads a Shift_JIS comma-separated file into a DataTable. The constructor opens the reader that
' ReadAll consumes; ReadAll first calls CountRowNumber, which scans the file a second time with
' its own reader to count lines (and, when needed, the widest line) for progress and column
' sizing. It then skips the lines before StartRow, builds columns from a header line, the given
' names or plain numbers, and adds one row per non-blank line while raising Progress. Errors are
' shown through HDialog.MessageError rather than thrown, and Close releases the file.
Imports System.Text
Imports System.IO

Namespace Data
Public Class HCsvReader

#Region "     宣言(CsvReader) "
    Public Event Progress(ByVal Percent As Integer, ByVal RowNumber As Integer)
    Private Reader As StreamReader
    ''' <summary>
    ''' -1 means the column count is not yet known; ReadAll fills it from the scan, the header line
    ''' or the Columns argument.
    ''' </summary>
    Private _ColumnNumber As Integer = -1
    ''' <summary>
    ''' Largest field count found by the last counting scan; ReadAll copies it into ColumnNumber.
    ''' </summary>
    Private _TempColumnNumber As Integer = -1
    Private ProgressValue As Integer = 0
    Public FileName As String
    ''' <summary>
    ''' -1 means not yet counted; CountRowNumber only scans while this is -1, so later calls return
    ''' the cached count.
    ''' </summary>
    Public RowNumber As Integer = -1
    ''' <summary>
    ''' One-based number of the first line ReadAll uses; with a header, that line is the header.
    ''' </summary>
    Public StartRow As Integer = 1
    Public Header As Boolean = False
    ''' <summary>
    ''' When set, each field is trimmed after its quotes are removed.
    ''' </summary>
    Public TrimColumnAll As Boolean = False
    ''' <summary>
    ''' Milliseconds taken by the last ReadAll, from the difference of two TickCount readings.
    ''' </summary>
    Public MeasureTime As Single
#End Region

#Region "    Open"
    Public Sub New( _
                  ByVal FileNameValue As String, _
                  Optional ByVal HeaderValue As Boolean = False)

        Try
            FileName = FileNameValue
            Header = HeaderValue
            RowNumber = -1
            ColumnNumber = -1
            _TempColumnNumber = -1
            Reader = New System.IO.StreamReader( _
                        FileName, _
                        System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            ' When opening fails, Reader stays Nothing and ReadAll then returns -1 without
            ' reading.
            Forms.Dialog.HDialog.MessageError(ex)

        End Try

    End Sub
#End Region

#Region "    CountRowNumber"
    Public Property ColumnNumber() As Integer
        Get
            Return _ColumnNumber
        End Get
        Set(ByVal ColumnNumberValue As Integer)
            _ColumnNumber = ColumnNumberValue
        End Set
    End Property
    ''' <summary>
    ''' Example: a 10-line file with StartRow 3 gives RowNumber 10 - 3 + 1 = 8, and a header line,
    ''' if any, is counted among those 8. The width is the most pieces any line splits into on plain
    ''' commas, including commas inside quotes. It returns 0 after an error.
    ''' </summary>
    Public Function CountRowNumber( _
                    Optional ByVal CountColumnNumber As Boolean = True) _
                    As Integer

        Try
            If RowNumber = -1 Then
                Dim TempReader As StreamReader
                Dim Row As Integer
                Dim TempString As String
                Dim TempStringArray As String()
                TempReader = New StreamReader(FileName)
                Row = 0
                _TempColumnNumber = -1
                While Not TempReader.Peek() = -1
                    TempString = TempReader.ReadLine
                    If CountColumnNumber Then

                        TempString = Trim(TempString)
                        TempStringArray = TempString.Split(New Char() {","c})
                        If TempStringArray.GetUpperBound(0) + 1 > _
                            _TempColumnNumber Then
                            _TempColumnNumber = TempStringArray.GetUpperBound(0) + 1
                        End If
                    End If
                    Row += 1
                End While
                TempReader.Close()
                RowNumber = Row - StartRow + 1

            End If

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
            Return 0
        End Try

        Return RowNumber

    End Function
#End Region

#Region "    ReadAll "
    Public Function ReadAll( _
                ByRef Table As DataTable, _
                Optional ByVal Columns() As String = Nothing) _
                As Integer

        Try
            If Reader Is Nothing Then
                Return -1
            End If
            Dim TempCount As Integer = System.Environment.TickCount

            ' A full width scan is needed only when neither a previous value nor explicit names
            ' exist; otherwise only rows are counted.
            If ColumnNumber = -1 And Columns Is Nothing Then
                CountRowNumber(True)
                ColumnNumber = _TempColumnNumber
            Else
                CountRowNumber(False)
            End If
            Application.DoEvents()
            Dim Cnt As Integer
            Dim ColumnData As DataColumn
            Dim Row As Integer
            If StartRow > 1 Then
                Dim TempString As String
                Dim TempI As Integer
                ' Lines before StartRow are read and discarded, so the header or first data row is
                ' what comes next.
                For TempI = 1 To StartRow - 1
                    TempString = Reader.ReadLine
                Next
            End If

            If Header = True Then
                Dim TempString As String
                TempString = Reader.ReadLine
                Dim TempStringArray As String()
                ' The header is split on every comma with no quote handling, and its field count
                ' replaces any earlier ColumnNumber.
                TempStringArray = TempString.Split(New Char() {","c})
                For Cnt = 0 To TempStringArray.GetUpperBound(0)
                    ColumnData = New DataColumn(TempStringArray(Cnt))
                    Table.Columns.Add(ColumnData)
                Next
                ColumnNumber = TempStringArray.GetUpperBound(0) + 1
            Else
                If Columns Is Nothing Then
                    For Cnt = 0 To ColumnNumber - 1
                        Dim TempI As Integer = Cnt + 1
                        ColumnData = New DataColumn(TempI.ToString)
                        Table.Columns.Add(ColumnData)
                    Next
                Else
                    For Cnt = 0 To Columns.GetUpperBound(0)
                        ColumnData = New DataColumn(Columns(Cnt))
                        Table.Columns.Add(ColumnData)
                    Next
                    ' Supplied names override the width found by the scan.
                    ColumnNumber = Columns.GetUpperBound(0) + 1
                End If
            End If
            Row = 0
            ProgressValue = 0
            While Not Reader.Peek() = -1

                Dim TempString As String
                TempString = Reader.ReadLine
                Row = Row + 1
                ' Spaces and tabs are trimmed from both ends; a line left empty adds no row but
                ' still advances Row, so progress stays in step with RowNumber.
                TempString = Trim(TempString)
                TempString = TempString.TrimStart(New Char() {CChar(vbTab)})
                TempString = TempString.TrimEnd(New Char() {CChar(vbTab)})
                If TempString.Length > 0 Then
                    Dim TempStringArray As String()
                    ' The row array always has ColumnNumber slots, so extra fields are dropped by
                    ' Exit For and missing ones stay Nothing.
                    ReDim TempStringArray(ColumnNumber - 1)
                    Dim TempArray As [String]()
                    ' The line is split on each comma outside double quotes first, and quotes are
                    ' removed from each field afterwards.
                    TempArray = System.Text.RegularExpressions.Regex.Split(TempString, ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                    ' For a,"b,c",d the split yields a, "b,c" and d, and each piece is then passed
                    ' to HString.RemoveDoubleQuotation.
                    For Cnt = 0 To TempArray.GetUpperBound(0)
                        TempArray(Cnt) = _
                        HString.RemoveDoubleQuotation(TempArray(Cnt))
                        If TrimColumnAll Then
                            TempArray(Cnt) = Trim(TempArray(Cnt))
                        End If

                        If Cnt < ColumnNumber Then
                            TempStringArray(Cnt) = TempArray(Cnt)

                        Else
                            Exit For
                        End If
                    Next
                    Table.Rows.Add(TempStringArray)

                    Dim TempInteger As Integer

                    ' Example: row 3 of 8 gives 300 / 8 = 37.5, which CInt rounds to 38; Progress
                    ' is raised only when this percentage rises.
                    TempInteger = CInt((Row * 100) / RowNumber)

                    If TempInteger > ProgressValue Then
                        ProgressValue = TempInteger
                        RaiseEvent Progress(ProgressValue, Row)
                        Application.DoEvents()
                    End If
                End If

            End While
            MeasureTime = System.Environment.TickCount - TempCount

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)

        End Try

    End Function
#End Region

#Region "    Close "
    ''' <summary>
    ''' Closes the reader opened by the constructor, which ReadAll has left open.
    ''' </summary>
    Public Function [Close]()
        Try
            Reader.Close()
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try

    End Function
#End Region

End Class
End Namespace
