''' <summary>
''' The examples of kinds F1 to F7.
''' </summary>
Public Class Form64
    Inherits Form14

    Public Sub New()
        moji = "F"
    End Sub
End Class
