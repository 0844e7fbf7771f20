' Holds shared, writable colours for DataGrid controls. SetGridColor copies four of them onto one
' grid, and HDesign reads two of them. Changes affect only grids styled afterwards.
' GridAlternateErrorColor is not applied by either.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Forms
    Public Class JaltazoColor

        Public Shared GridAlternateColor As Color = Color.LightBlue
        Public Shared GridAlternateErrorColor As Color = Color.LightSalmon
        Public Shared GridCaptionBackColor As Color = Color.LightGray
        Public Shared GridBackGroundColor As System.Drawing.Color = System.Drawing.Color.Gainsboro
        Public Shared GridSelectionBackColor As System.Drawing.Color = System.Drawing.Color.RoyalBlue

        Public Shared Sub SetGridColor(ByRef Grid As DataGrid)
            Grid.AlternatingBackColor = GridAlternateColor
            Grid.CaptionBackColor = GridCaptionBackColor
            Grid.BackgroundColor = GridBackGroundColor
            Grid.SelectionBackColor = GridSelectionBackColor
        End Sub


    End Class
End Namespace
