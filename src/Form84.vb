''' <summary>
''' The examples of kinds H1 to H7.
''' </summary>
Public Class Form84
    Inherits Form14

    Public Sub New()
        moji = "H"
    End Sub
End Class
