' Writes a DataTable to a Shift_JIS comma-separated file, replacing any existing file. The
' constructor opens the writer, WriteAll writes an optional header line of column names and then
' one line per row, and Close releases the file. Values are joined with commas exactly as
' converted, with no quoting. Errors are shown through HDialog.MessageError instead of being
' thrown.
Imports System.Text
Imports System.IO

Namespace Data
Public Class HCsvWriter

#Region "     宣言(CsvWriter) "
    Public Event Progress(ByVal Percent As Integer, ByVal RowNumber As Integer)
    Private Writer As StreamWriter
    Public FileName As String
    Public Header As Boolean = False
    Public TrimAll As Boolean = False
    Public MeasureTime As Single
    Private ProgressValue As Integer = 0
#End Region

#Region "    Open "
    Public Sub New( _
                  ByVal FileNameValue As String, _
                  Optional ByVal HeaderValue As Boolean = False)

        Try
            FileName = FileNameValue
            Header = HeaderValue
            ' The False argument makes the writer overwrite an existing file instead of appending
            ' to it.
            Writer = New StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try

    End Sub
#End Region

#Region "    Write "
    Public Function WriteAll( _
                ByRef Table As DataTable, _
                Optional ByVal Columns() As String = Nothing) _
                As Integer

        Try
            Dim Row As Integer
            Dim TotalRow As Integer
            Dim Line As String
            Dim TempLine As String
            Dim DataType As Type
            Dim TempInteger As Integer
            ' Column names are joined with commas and written without quotes.
            If Header = True Then
                Line = ""
                Dim i As Integer
                For i = 0 To Table.Columns.Count - 1
                    If IsDBNull(Table.Columns(i).ColumnName) = False Then
                        Line = Line & Table.Columns(i).ColumnName
                    End If
                    If i < Table.Columns.Count - 1 Then
                        Line = Line & ","
                    End If
                Next
                Writer.WriteLine(Line)
            End If
            Row = 0
            TotalRow = Table.Rows.Count
            ProgressValue = 0
            Dim r As Integer
            For r = 0 To Table.Rows.Count - 1
                TempLine = ""
                Row = Row + 1
                Dim c As Integer
                For c = 0 To Table.Columns.Count - 1
                    ' A DBNull cell writes nothing, but the jump to NextColumn still adds its
                    ' separator, so a null in the middle of three columns gives "a,,c".
                    If (IsDBNull(Table.Rows(r)(c))) Then
                        GoTo NextColumn
                    End If
                    DataType = Table.Rows(r)(c).GetType

                    ' Guid values are formatted with Guid.ToString and every other type goes
                    ' through CStr; TrimAll trims only the CStr results.
                    If TrimAll Then
                        If DataType Is System.Type.GetType("System.Guid") Then
                            TempLine = TempLine & _
                             CType(Table.Rows(r)(c), Guid).ToString

                        Else
                            TempLine = TempLine & _
                            Trim(CStr(Table.Rows(r)(c)))
                        End If

                    Else
                        If DataType Is System.Type.GetType("System.Guid") Then
                            TempLine = TempLine & CType(Table.Rows(r)(c), Guid).ToString
                        Else
                            TempLine = TempLine & CStr(Table.Rows(r)(c))
                        End If

                    End If

NextColumn:
                    If c < Table.Columns.Count - 1 Then
                        TempLine = TempLine & ","
                    End If

                Next
                Writer.WriteLine(TempLine)
                ' Example: row 3 of 200 gives 300 / 200 = 1.5, which CInt rounds to 2; Progress is
                ' raised only when the whole percentage rises.
                TempInteger = CInt((Row * 100) / TotalRow)
                If TempInteger > ProgressValue Then
                    ProgressValue = TempInteger
                    RaiseEvent Progress(ProgressValue, Row)
                    Application.DoEvents()
                End If


            Next

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)

        End Try


    End Function
#End Region

#Region "    Close "
    ''' <summary>
    ''' Closing the writer flushes the buffered lines, so the file is complete only after this call.
    ''' </summary>
    Public Function [Close]()
        Try

            Writer.Close()
        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
        End Try


    End Function
#End Region

End Class
End Namespace
