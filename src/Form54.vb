''' <summary>
''' The examples of kinds E1 to E7.
''' </summary>
Public Class Form54
    Inherits Form14

    Public Sub New()
        moji = "E"
    End Sub
End Class
