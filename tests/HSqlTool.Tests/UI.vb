Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for driving Windows Forms from a test: pumping the message loop, and answering the
''' modal dialogs (ShowDialog, MessageBox) that the product opens, as a person would.
''' </summary>
Public Module UI

    ''' <summary>Runs the message loop until cond holds or ms pass; returns cond.</summary>
    Public Function PumpUntil(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If cond() Then Return True
            Thread.Sleep(10)
        Loop While sw.ElapsedMilliseconds < ms
        Return cond()
    End Function

    ''' <summary>All text shown on a form and its controls, joined (a message box draws its message itself).</summary>
    Public Function TextOf(ByVal c As Control) As String
        Dim s As String = c.Text
        Dim message As Reflection.FieldInfo = c.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If message IsNot Nothing Then s &= " " & CStr(message.GetValue(c))
        For Each child As Control In c.Controls
            s &= " " & TextOf(child)
        Next
        Return s
    End Function

    ''' <summary>
    ''' While alive, each modal dialog that opens is handed to Act (which may fill it in and press a
    ''' button); when Act is not given, or leaves it open, it is closed with Answer. The text of
    ''' each dialog is kept in Seen.
    ''' </summary>
    Public Class DialogAnswerer
        Implements IDisposable

        Private WithEvents Tmr As New System.Windows.Forms.Timer
        Public Answer As DialogResult = DialogResult.OK
        Public Act As Action(Of Form)
        Public Seen As New List(Of String)
        Private ReadOnly Handled As New List(Of Form)

        Public Sub New(Optional ByVal answer As DialogResult = DialogResult.OK, Optional ByVal act As Action(Of Form) = Nothing)
            Me.Answer = answer
            Me.Act = act
            Tmr.Interval = 100
            Tmr.Start()
        End Sub

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.Modal AndAlso f.Visible AndAlso Not Handled.Contains(f) Then
                    Handled.Add(f)
                    Seen.Add(TextOf(f))
                    ' Answered from the dialog's own message loop, so that the timer keeps
                    ' answering the dialogs that this answer opens in turn.
                    Dim dialog As Form = f
                    f.BeginInvoke(New MethodInvoker(Sub() Answer_(dialog)))
                End If
            Next
            Handled.RemoveAll(Function(f) f.IsDisposed OrElse Not f.Visible)
        End Sub

        Private Sub Answer_(ByVal f As Form)
            If Act IsNot Nothing Then Act(f)
            If f.Visible AndAlso Not f.IsDisposed AndAlso f.DialogResult = DialogResult.None Then f.DialogResult = Answer
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tmr.Stop()
            Tmr.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Closes f. HSysInfo's window is hidden instead: started with arguments (as this test process
    ''' is) its Load recreates its handle, and once disposed, Mono keeps sending that old X window
    ''' paint messages that flood every later message loop of the process.
    ''' </summary>
    Public Sub EndForm(ByVal f As Form)
        If TypeOf f Is HSysInfo.frmMain Then f.Hide() Else f.Dispose()
    End Sub

    ''' <summary>A key going down on c, as from the keyboard.</summary>
    Public Sub KeyDown(ByVal c As Control, ByVal keys As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New KeyEventArgs(keys)})
        Application.DoEvents()
    End Sub

    ''' <summary>A character typed into c; True when c refuses it.</summary>
    Public Function Refused(ByVal c As Control, ByVal ch As Char) As Boolean
        Dim e As New KeyPressEventArgs(ch)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {e})
        Return e.Handled
    End Function

    ''' <summary>A form holding the given controls one below another, shown.</summary>
    Public Function Host(ParamArray ByVal controls() As Control) As Form
        Dim f As New Form With {.Width = 600, .Height = 400}
        Dim top As Integer = 5
        For Each c As Control In controls
            c.Top = top
            top += c.Height + 5
            f.Controls.Add(c)
        Next
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>The control drawn into a bitmap.</summary>
    Public Function Render(ByVal c As Control) As Bitmap
        Dim b As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(b, New Rectangle(0, 0, c.Width, c.Height))
        Return b
    End Function

    ''' <summary>How many pixels of the bitmap have the colour.</summary>
    Public Function Pixels(ByVal b As Bitmap, ByVal colour As Color) As Integer
        Dim n As Integer = 0
        For x As Integer = 0 To b.Width - 1
            For y As Integer = 0 To b.Height - 1
                If b.GetPixel(x, y).ToArgb() = colour.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>Descendant controls of c, depth first.</summary>
    Public Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    ''' <summary>The common dialog (file, folder, colour) whose window f is; Nothing for other forms.</summary>
    Public Function DialogOf(ByVal f As Form) As CommonDialog
        Dim owner As Reflection.FieldInfo = f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If f.GetType().DeclaringType IsNot GetType(CommonDialog) OrElse owner Is Nothing Then Return Nothing
        Return CType(owner.GetValue(f), CommonDialog)
    End Function

    Public Function IsFileDialog(ByVal f As Form) As Boolean
        Return TypeOf DialogOf(f) Is FileDialog
    End Function

    ''' <summary>Types path into the file name box of a file dialog's window and presses its Open/Save button.</summary>
    Public Sub AnswerFileDialog(ByVal f As Form, ByVal path As String)
        Dim dialog As FileDialog = CType(DialogOf(f), FileDialog)
        Dim field = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
        CType(field("fileNameComboBox"), ComboBox).Text = path
        CType(field("openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>Closes every open form, so that one test's windows do not reach the next.</summary>
    Public Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.IsMdiChild Then Continue For
            EndForm(f)
        Next
        Application.DoEvents()
    End Sub
End Module
