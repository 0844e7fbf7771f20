' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString, the VB6 compatibility
' library that Mono does not have. CLha uses it as the output buffer handed to unlha32.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class FixedLengthString
        Private ReadOnly _Value As String

        Public Sub New(ByVal MaxChars As Integer)
            _Value = New String(" "c, MaxChars)
        End Sub

        Public ReadOnly Property Value() As String
            Get
                Return _Value
            End Get
        End Property
    End Class
End Namespace
