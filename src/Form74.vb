''' <summary>
''' The examples of kinds G1 to G7.
''' </summary>
Public Class Form74
    Inherits Form14

    Public Sub New()
        moji = "G"
    End Sub
End Class
