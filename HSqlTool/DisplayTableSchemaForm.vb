Option Strict Off
Option Explicit On 
Imports System.Drawing
Imports Jaltazo.Parameter
Imports Jaltazo.Forms.Dialog
Imports Jaltazo.Data


Public Class DisplayTableSchemaForm
    Inherits Jaltazo.Forms.HFunctionForm

    ''' <summary>
    ''' Bar is non-Nothing only while an export runs. ExportData uses it as a busy flag, and
    ''' Progress writes into it.
    ''' </summary>
    Private Bar As Jaltazo.Forms.Dialog.HProgressBarForm
    ''' <summary>
    ''' Prefix of the progress message, set at the start of each export and followed by the row
    ''' count.
    ''' </summary>
    Private MsgProc As String = ""
    Public TableName As String
    ''' <summary>
    ''' The caller fills this before the form is shown. Load binds the grid to its first table, so
    ''' it must hold at least one.
    ''' </summary>
    Public ds As New DataSet

    Private WithEvents Wt As Jaltazo.Data.HCsvWriter

#Region " ディスプレイコントロール配置予約 "

    ''' <summary>
    ''' Binding by DataMember makes the grid show table 0 rather than the DataSet's table list.
    ''' </summary>
    Private Sub DisplayTableSchemaForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FunctionKey.Key4.Text = "保存"
        Me.GridView.DataSource = ds
        Me.GridView.DataMember = ds.Tables(0).TableName

    End Sub

#End Region

#Region "ファンクションキーイベント"

    Private Sub Form_FunctionKeyClick(ByVal sender As Object, ByVal e As Jaltazo.HKeyEventArgs) Handles Me.FunctionKeyClick
        Do_FunctionKeyClick(e.Keys, e.Shift)
    End Sub

    ''' <summary>
    ''' Grid key presses go through the same dispatch as the function-key bar, with shift always
    ''' passed as True.
    ''' </summary>
    Private Sub grd_KeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridView.KeyDownEvent
        Do_FunctionKeyClick(e.KeyData, True)
    End Sub

    ''' <summary>
    ''' Only F4 acts; the shift and EndFlag arguments do not change the result. Errors are shown
    ''' instead of being thrown.
    ''' </summary>
    Private Sub Do_FunctionKeyClick(ByVal key As System.Windows.Forms.Keys, ByVal shift As Boolean, Optional ByVal EndFlag As Boolean = False)
        Try

            Select Case key
                Case Keys.F4
                    ExportData()
            End Select

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try

    End Sub

    Private Sub ExportData()
        ' An export already running (its progress lets keys through) is not started again.
        If Bar IsNot Nothing Then Exit Sub
        Try

            ' The default file name is the table name plus _Schema.csv in My Documents. An empty
            ' result means the dialog was cancelled, and nothing has been created yet.
            Dim FileName As String = HDialog.SaveFile(Me.TableName & "_Schema.csv", Jaltazo.HEnvironment.GetEnvironmentFolder(Jaltazo.HEnvironment.FolderTypes.PC_MyDocuments), "csv", "カンマ区切りテキスト", "")
            If FileName = "" Then Exit Sub
            ' The bar is created before the writer is hooked up, so Progress always finds it.
            Bar = New Jaltazo.Forms.Dialog.HProgressBarForm
            Bar.Value = 0
            Me.MsgProc = Me.TableName & "保存中..."
            Bar.Show()
            Wt = New Jaltazo.Data.HCsvWriter(FileName)
            Wt.TrimAll = True
            AddHandler Wt.Progress, AddressOf Progress
            Wt.WriteAll(ds.Tables(0))
            Wt.Close()
            Bar.Close()
            Bar = Nothing

        Catch ex As Exception
            ErrorDialog.MessageError(ex)
        End Try
    End Sub

    

    ''' <summary>
    ''' Only a rising percentage updates the bar. Events at 3, 3 and 4 repaint twice, and DoEvents
    ''' lets each repaint show during the write.
    ''' </summary>
    Private Sub Progress(ByVal Percent As Integer, ByVal Number As Integer)
        If Bar.Value < Percent Then
            Bar.Value = Percent
            Bar.Message = Me.MsgProc & Number & "行"
            Application.DoEvents()
        End If

    End Sub

#End Region

End Class
