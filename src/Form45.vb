''' <summary>
''' 選択印刷 of Form41: all thirty boxes list D1 to D7, and the sheets are Form46 and Form47.
''' </summary>
Public Class Form45
    Inherits Form5

    Public Sub New()
        retu1 = "D"
        retu2 = "D"
    End Sub

    Protected Overrides Sub Hyouji()
        Form46.Close()
        Form46.Show()
        Form47.Close()
        Form47.Show()
    End Sub
End Class
