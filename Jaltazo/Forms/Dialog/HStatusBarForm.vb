' A one-line status window that resizes itself to its message. Every Message assignment lays out
' the form again. Load applies the status-window design and starts TimerAfterLoad, whose first
' tick switches it off again. Escape closes the window. A left-button drag on the form or the
' label moves it.
Imports System.ComponentModel
Namespace Forms.Dialog
Public Class HStatusBarForm
    Inherits Form

    Public Sub New()
        '初期設定を読み込む
        InitializeComponent()

    End Sub
    Const DEF_LABEL_WIDTH As Integer = 172
    Const DEF_SPACE As Integer = 12
    ''' <summary>
    ''' メッセージの取得設定
    ''' </summary>
    Property Message() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal value As String)
            lblStatus.Text = value
            LayoutForm()
        End Set
    End Property
    ''' <summary>
    ''' Compares against the fixed 172, not the current width, so the label shrinks back after a
    ''' long message. A text measuring 300 gives a label of 312 and a form of 336. Text measuring
    ''' 100 gives 172 and 196.
    ''' </summary>
    Private Sub LayoutForm()
        '幅サイズを計算
        Dim g As Graphics = Me.CreateGraphics
        Dim msg As String
        Dim sizef As New SizeF
        msg = lblStatus.Text
        sizef = g.MeasureString(msg, lblStatus.Font)
        ' The Graphics object is released as soon as the size is known.
        g.Dispose()
        Dim work As Integer
        work = sizef.Width
        If work >= DEF_LABEL_WIDTH Then
            '収まらない
            lblStatus.Width = work + DEF_SPACE
            Me.Width = lblStatus.Width + 12 + 12
        Else

            lblStatus.Width = DEF_LABEL_WIDTH
            Me.Width = 172 + 12 + 12
        End If
    End Sub


#Region "Form event"
    Private Sub HStatusBarForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call HDesign.FormDesign(Me, HFormType.StatusWindow)
        ' The timer's first Tick turns it back off, so it fires at most once after each load.
        Me.TimerAfterLoad.Enabled = True
    End Sub
    Private Sub TimerAfterLoad_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAfterLoad.Tick
        TimerAfterLoad.Enabled = False
    End Sub
    Private Sub HStatusBarForm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
    Private Sub HStatusBarForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                Call Me.Close()
        End Select
    End Sub
    Private mousePoint As Point
    Private Sub HStatusBarForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, lblStatus.MouseDown
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            ' Stores the negated press point so MouseMove can add the current point and get the
            ' drag distance.
            mousePoint = New Point(-e.X, -e.Y)
        End If
    End Sub
    Private Sub HStatusBarForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, lblStatus.MouseMove
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            ' Pressing at Y 10 and moving to Y 4 lifts the window 6 pixels.
            SetDesktopLocation(Me.Left + mousePoint.X + e.X, Me.Top + mousePoint.Y + e.Y)
        End If
    End Sub
#End Region

End Class
End Namespace
