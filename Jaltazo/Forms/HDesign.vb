' Applies a common look to a form depending on its HFormType. Normal dialogs, MDI children, tool
' windows and status windows go through SetControlDesign, which sets the shared background image
' and makes default-coloured controls transparent. Some kinds also change the window state or
' border style. MDIMain and TabedOptionWindow skip SetControlDesign and get no background image.
Imports System.Windows.Forms
Namespace Forms
    Public Class HDesign
        ''' <summary>
        ''' frm must be a Form or a subclass, since every branch casts it. For example, MDIChild
        ''' gets the background styling and is also maximized inside its parent.
        ''' </summary>
        Public Shared Function FormDesign(ByVal frm As Object, Optional ByVal frmType As Forms.HFormType = HFormType.NormalDialog) As Object
            Select Case frmType
                Case HFormType.NormalDialog
                    SetControlDesign(frm)
                Case HFormType.MDIMain
                    CType(frm, Form).WindowState = FormWindowState.Maximized
                Case HFormType.MDIChild
                    SetControlDesign(frm)
                    CType(frm, Form).WindowState = FormWindowState.Maximized
                Case HFormType.ToolWindow
                    SetControlDesign(frm)
                    CType(frm, Form).FormBorderStyle = FormBorderStyle.FixedToolWindow
                Case HFormType.StatusWindow
                    SetControlDesign(frm)
                Case HFormType.TabedOptionWindow
                    CType(frm, Form).FormBorderStyle = FormBorderStyle.FixedToolWindow

            End Select
        End Function

        Public Shared Function GetBackgroundImage() As System.Drawing.Image
            Return HResource.GetResourceBitmap("background.gif", "Jaltazo")
        End Function

        Private Shared Sub SetControlDesign(ByVal frm As Object)
            CType(frm, Form).BackgroundImage = GetBackgroundImage()
            Dim c As Control
            ' Only the form's direct children are visited, so controls nested inside a GroupBox,
            ' Panel or TabControl are left unchanged.
            For Each c In CType(frm, Form).Controls
                ' The cases match the exact runtime type, so a subclass of Label or Button falls
                ' through and keeps its colours. TextBox and TabControl are matched but left
                ' unchanged.
                Select Case c.GetType()
                    Case GetType(TextBox)
                    Case GetType(Label), GetType(LinkLabel), GetType(CheckBox), GetType(RadioButton), GetType(GroupBox), GetType(Panel), GetType(Button)
                        ' Only controls still on the default SystemColors.Control colour become
                        ' transparent, letting the background image show through. Colours set
                        ' explicitly are kept.
                        If c.BackColor.Equals(System.Drawing.SystemColors.Control) Then
                            c.BackColor = System.Drawing.Color.Transparent
                        End If
                    Case GetType(DataGrid)
                        ' Grid colours come from the shared JaltazoColor fields, so changing those
                        ' fields before FormDesign runs changes how every grid styled afterwards
                        ' looks.
                        CType(c, DataGrid).CaptionBackColor = JaltazoColor.GridCaptionBackColor
                        CType(c, DataGrid).AlternatingBackColor = JaltazoColor.GridAlternateColor
                    Case GetType(Controls.HInputBox)
                        If c.BackColor.Equals(System.Drawing.SystemColors.Control) Then
                            c.BackColor = System.Drawing.Color.Transparent
                        End If
                    Case GetType(TabControl)
                End Select
            Next
        End Sub
    End Class
End Namespace
