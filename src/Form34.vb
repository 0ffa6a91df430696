''' <summary>
''' The examples of kinds C1 to C7.
''' </summary>
Public Class Form34
    Inherits Form14

    Public Sub New()
        moji = "C"
    End Sub
End Class
