''' <summary>
''' 選択印刷 of Form91: all thirty boxes list E1 to I7, and the sheets are Form96 and Form97.
''' </summary>
Public Class Form95
    Inherits Form5

    Public Sub New()
        retu1 = "EFGHI"
        retu2 = "EFGHI"
    End Sub

    Protected Overrides Sub Hyouji()
        Form96.Close()
        Form96.Show()
        Form97.Close()
        Form97.Show()
    End Sub
End Class
