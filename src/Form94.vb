''' <summary>
''' The examples of kinds I1 to I7.
''' </summary>
Public Class Form94
    Inherits Form14

    Public Sub New()
        moji = "I"
    End Sub
End Class
