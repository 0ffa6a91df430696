''' <summary>
''' 比例式: kinds I1 to I7, every term from 1 to 99; I7 has a fraction answer. Button9 opens the
''' selection print Form95.
''' </summary>
Public Class Form91
    Inherits Form11

    Public Sub New()
        InitializeComponent()
        ' Form11's controls are already scaled to the font when Button9 comes in; it follows them.
        Button9.Scale(New SizeF(Button1.Width / 76.0F, Button1.Height / 26.0F))
        moji = "I"
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form95.Close()
        Form95.Show()
    End Sub

    Sub Sikimoji91() 'x:a=b:c
        Dim b = rnd.Next(1, 10), c = rnd.Next(1, 10), k = rnd.Next(1, 10)
        dai = "x:" & c * k & "=" & b & ":" & c
        kota = "x=" & b * k
    End Sub

    Sub Sikimoji92() 'a:x=b:c
        Dim b = rnd.Next(1, 10), c = rnd.Next(1, 10), k = rnd.Next(1, 10)
        dai = b * k & ":x=" & b & ":" & c
        kota = "x=" & c * k
    End Sub

    Sub Sikimoji93() 'a:b=x:c
        Dim a = rnd.Next(1, 10), b = rnd.Next(1, 10), k = rnd.Next(1, 10)
        dai = a & ":" & b & "=x:" & b * k
        kota = "x=" & a * k
    End Sub

    Sub Sikimoji94() 'a:b=c:x
        Dim a = rnd.Next(1, 10), b = rnd.Next(1, 10), k = rnd.Next(1, 10)
        dai = a & ":" & b & "=" & a * k & ":x"
        kota = "x=" & b * k
    End Sub

    Sub Sikimoji95() '(x+a):b=c:d
        Dim a, b, c, d As Integer
        Do
            a = rnd.Next(1, 10) : b = rnd.Next(1, 10) : c = rnd.Next(1, 10) : d = rnd.Next(1, 10)
        Loop While (b * c) Mod d <> 0 OrElse b * c \ d <= a
        dai = "(x+" & a & "):" & b & "=" & c & ":" & d
        kota = "x=" & b * c \ d - a
    End Sub

    Sub Sikimoji96() 'a:(x-b)=c:d
        Dim a, b, c, d As Integer
        Do
            a = rnd.Next(1, 10) : b = rnd.Next(1, 10) : c = rnd.Next(1, 10) : d = rnd.Next(1, 10)
        Loop While (a * d) Mod c <> 0
        dai = a & ":(x-" & b & ")=" & c & ":" & d
        kota = "x=" & a * d \ c + b
    End Sub

    Sub Sikimoji97() 'x:a=b:c
        Dim a, b, c As Integer
        Do
            a = rnd.Next(1, 10) : b = rnd.Next(1, 10) : c = rnd.Next(1, 10)
        Loop While (a * b) Mod c = 0
        dai = "x:" & a & "=" & b & ":" & c
        kota = "x=" & Bunsu(a * b, c)
    End Sub
End Class
