Namespace Controls
Partial Class HFunctionKeyButton
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'PictureButton
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Name = "PictureButton"
        Me.Size = New System.Drawing.Size(62, 34)

    End Sub

End Class
End Namespace
