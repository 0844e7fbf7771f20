' A small progress window with a status line and a bar. SetValue writes a formatted message to the
' label and moves the bar. MaxValue must be set before values are pushed, because a value above it
' is dropped. A left-button drag on the form, the label or the bar moves the window, and Escape
' closes it.
Namespace Forms.Dialog
Public Class HProgressBarForm
    Inherits Form
    Const DEF_LABEL_WIDTH As Integer = 172
    Const DEF_SPACE As Integer = 12
    Public Sub New()
        '初期設定を読み込む
        InitializeComponent()

    End Sub
    Public Sub SetValue(ByVal iValue As Integer, ByVal BaseMessage As String, Optional ByVal Unit As String = "件")
        Dim msg As String
        ' With MaxValue 10, SetValue(3, "Reading") shows "Reading(3 / 10 件)".
        msg = BaseMessage & "(" & iValue & " / " & MaxValue & " " & Unit & ")"
        Me.Message = msg
        Me.Value = iValue
    End Sub
    ''' <summary>
    ''' メッセージの取得設定
    ''' </summary>
    Property Message() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal value As String)
            lblStatus.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The Object value is converted to the bar's Integer Maximum on assignment, so it must hold a
    ''' number.
    ''' </summary>
    Property MaxValue() As Object
        Get
            Return prgBar.Maximum
        End Get
        Set(ByVal value As Object)
            prgBar.Maximum = value
        End Set
    End Property
    Property Value() As Single
        Get
            Return prgBar.Value
        End Get
        Set(ByVal value As Single)
            ' A value above the maximum is dropped rather than clamped. With Maximum 10, setting
            ' 12 leaves the bar where it was.
            If MaxValue >= value Then
                prgBar.Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sizes the label, bar and form to the message. Text measuring 250 at or past the current
    ''' label width gives a label and bar of 262 and a form of 286. Shorter text resets them to 172
    ''' and 196.
    ''' </summary>
    Private Sub LayoutForm()
        '幅サイズを計算
        Dim g As Graphics = Me.CreateGraphics
        Dim msg As String
        Dim sizef As New SizeF
        msg = lblStatus.Text
        sizef = g.MeasureString(msg, lblStatus.Font)
        Dim work As Integer
        ' Assigning the Single width to an Integer rounds it to whole pixels.
        work = sizef.Width
        If work >= lblStatus.Width Then
            '収まらない
            lblStatus.Width = work + DEF_SPACE
            prgBar.Width = lblStatus.Width
            Me.Width = lblStatus.Width + 12 + 12
        Else

            lblStatus.Width = DEF_LABEL_WIDTH
            prgBar.Width = lblStatus.Width
            Me.Width = 172 + 12 + 12
        End If
    End Sub
#Region "Form event"
    Private Sub HProgressBarForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call HDesign.FormDesign(Me, HFormType.StatusWindow)
    End Sub
    Private Sub HProgressBarForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                Call Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Holds the negated press position, relative to the control that got the press.
    ''' </summary>
    Private mousePoint As Point
    Private Sub HProgressBarForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, _
                                              lblStatus.MouseDown, prgBar.MouseDown
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            mousePoint = New Point(-e.X, -e.Y)
        End If
    End Sub
    Private Sub HProgressBarForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, _
                                                 lblStatus.MouseMove, prgBar.MouseMove
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            ' Adding the current position to the negated press position gives the mouse's travel
            ' since the press. Pressing at X 40 and moving to X 55 shifts the form 15 pixels
            ' right.
            SetDesktopLocation(Me.Left + mousePoint.X + e.X, Me.Top + mousePoint.Y + e.Y)
        End If
    End Sub
#End Region

End Class
End Namespace
