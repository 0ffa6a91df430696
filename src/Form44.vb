''' <summary>
''' The examples of kinds D1 to D7.
''' </summary>
Public Class Form44
    Inherits Form14

    Public Sub New()
        moji = "D"
    End Sub
End Class
