' MDI child base form with a strip of twelve function-key buttons, FunctionKey. KeyDown maps F1 to
' F12 onto the matching button's PerformClick. The strip's KeyClick raises FunctionKeyClick for
' the owning code. If no handler sets e.Handled, an F12 with no modifiers closes the form. Holding
' Shift switches the button captions to their Shift text, and they return to Normal on key release
' or after a click. Load applies the MDIChild design and loads the button bitmaps.
Imports Jaltazo.Controls

Namespace Forms
    Public Class HFunctionForm
        Private Const WM_KEYDOWN As Integer = 256

        ''' <summary>
        ''' A handler can set e.Handled to True to stop the default F12 close.
        ''' </summary>
        Public Event FunctionKeyClick(ByVal sender As Object, ByVal e As HKeyEventArgs)

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Sets all twelve buttons' captions explicitly, then refreshes each one so it repaints at
        ''' once. Calling it with no argument restores the Normal captions.
        ''' </summary>
        Public Sub RefreshFunctionKey(Optional ByVal shift As Boolean = False)
            If shift Then
                FunctionKey.Key1.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key2.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key3.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key4.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key5.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key6.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key7.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key8.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key9.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key10.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key11.TextType = HFunctionKeyButton.TextTypes.Shift
                FunctionKey.Key12.TextType = HFunctionKeyButton.TextTypes.Shift
            Else
                FunctionKey.Key1.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key2.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key3.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key4.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key5.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key6.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key7.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key8.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key9.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key10.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key11.TextType = HFunctionKeyButton.TextTypes.Normal
                FunctionKey.Key12.TextType = HFunctionKeyButton.TextTypes.Normal
            End If
            FunctionKey.Key1.Refresh()
            FunctionKey.Key2.Refresh()
            FunctionKey.Key3.Refresh()
            FunctionKey.Key4.Refresh()
            FunctionKey.Key5.Refresh()
            FunctionKey.Key6.Refresh()
            FunctionKey.Key7.Refresh()
            FunctionKey.Key8.Refresh()
            FunctionKey.Key9.Refresh()
            FunctionKey.Key10.Refresh()
            FunctionKey.Key11.Refresh()
            FunctionKey.Key12.Refresh()
        End Sub

        Private Sub HFunctionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Forms.HDesign.FormDesign(Me, Forms.HFormType.MDIChild)
            ' GetUpperBound(0) covers every element of KeyAll whatever its length.
            For i As Integer = 0 To FunctionKey.KeyAll.GetUpperBound(0)
                FunctionKey.KeyAll(i).Image = HResource.GetResourceBitmap("FKey.bmp", "Jaltazo")
                FunctionKey.KeyAll(i).ImageDown = HResource.GetResourceBitmap("FKeyDown.bmp", "Jaltazo")
                FunctionKey.KeyAll(i).ImageHover = HResource.GetResourceBitmap("FKeyHover.bmp", "Jaltazo")
                ' Disabled keys use the same FKey.bmp as the normal image, so they are drawn like
                ' enabled ones.
                FunctionKey.KeyAll(i).ImageDisabled = HResource.GetResourceBitmap("FKey.bmp", "Jaltazo")
            Next
        End Sub

        Private Sub HFunctionForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            ' KeyData carries the modifier bits, so the And is nonzero, and therefore True,
            ' whenever Shift is held. For example, Shift+F3 gives F3 Or Shift.
            If e.KeyData And Keys.Shift Then
                If FunctionKey.TextType <> HFunctionKeyButton.TextTypes.Shift Then
                    FunctionKey.TextType = HFunctionKeyButton.TextTypes.Shift
                End If
            End If

            ' KeyCode has the modifiers stripped. So F3, Shift+F3 and Ctrl+F3 all click Key3, and
            ' the click handler tells them apart through e.
            Select Case e.KeyCode
                Case Keys.F1
                    FunctionKey.Key1.PerformClick()
                Case Keys.F2
                    FunctionKey.Key2.PerformClick()
                Case Keys.F3
                    FunctionKey.Key3.PerformClick()
                Case Keys.F4
                    FunctionKey.Key4.PerformClick()
                Case Keys.F5
                    FunctionKey.Key5.PerformClick()
                Case Keys.F6
                    FunctionKey.Key6.PerformClick()
                Case Keys.F7
                    FunctionKey.Key7.PerformClick()
                Case Keys.F8
                    FunctionKey.Key8.PerformClick()
                Case Keys.F9
                    FunctionKey.Key9.PerformClick()
                Case Keys.F10
                    FunctionKey.Key10.PerformClick()
                Case Keys.F11
                    FunctionKey.Key11.PerformClick()
                Case Keys.F12
                    FunctionKey.Key12.PerformClick()
            End Select
            ' Only F10 is marked handled; every other key continues through normal key processing.
            If e.KeyCode = Keys.F10 Then e.Handled = True
        End Sub

        Private Sub HFunctionForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
            ' When Shift itself is released, KeyData is ShiftKey without the Shift modifier bit,
            ' so the And gives 0 and the captions revert. Releasing another key while Shift is
            ' still down leaves the Shift captions.
            If (e.KeyData And Keys.Shift) <> Keys.Shift Then
                FunctionKey.TextType = HFunctionKeyButton.TextTypes.Normal
            End If
        End Sub

        Private Sub FunctionKey_KeyClick(ByVal sender As Object, ByVal e As HKeyEventArgs) Handles FunctionKey.KeyClick
            ' Clicks on disabled buttons are dropped completely: no event is raised and the
            ' captions are not reset.
            If CType(sender, HFunctionKeyButton).GetEnabled = False Then Exit Sub
            RaiseEvent FunctionKeyClick(sender, e)

            If Not e.Handled Then
                ' For example, Shift+F12 or an F12 already handled by a subscriber does not close
                ' the form.
                If e.Keys = Keys.F12 And Not e.Shift And Not e.Control And Not e.Alt Then
                    Me.Close()
                End If
            End If
            ' After any enabled click the captions return to Normal, even if Shift is still held,
            ' until the next Shift key-down.
            FunctionKey.TextType = HFunctionKeyButton.TextTypes.Normal
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Parent must be a form with IsMdiContainer True, because WinForms rejects setting
        ''' MdiParent to any other form.
        ''' </summary>
        Public Sub ShowForm(ByVal Parent As Object)
            Me.MdiParent = Parent
            Me.Show()
        End Sub

        Public Function GetIcon() As System.Drawing.Image
            Return HResource.GetResourceBitmap("Icon.gif", "Form")
        End Function
        ''' <summary>
        ''' The menu title follows the form's current caption, so changing Text changes it too.
        ''' </summary>
        Public Function GetMenuTitle() As String
            Return Me.Text
        End Function
    End Class
End Namespace
