''' <summary>
''' The shared example screen: on Load it draws one fresh example of each of its letter's seven
''' kinds, headed by the code. D7 shows its two rows stacked with "+)" and a rule, as Form41.mon7
''' does.
''' </summary>
Public Class Form14
    Public moji As String = "A"

    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = Me.GetType().Name
        g.FillRectangle(Brushes.White, 0, 0, 600, 660)
        For k = 1 To 7
            Dim y As Integer = 90 * k - 70
            Dim f As Object = Tukuru(moji & k)
            If moji & k = "D7" Then
                gyou2(10, y, "D7", 20)
                gyou2(136, y, f.dai1, 20)
                gyou2(136, y + 25, f.dai2, 20)
                g.DrawLine(pen1b, 100, y + 65, 260, y + 65)
                gyou2(100, y + 25, f.zan1, 20)
            Else
                gyou2(10, y, moji & k & "  " & f.dai, 20)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
