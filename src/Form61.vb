''' <summary>
''' 方程式② 移項と化単: kinds F1 to F7, each built from its whole answer x.
''' </summary>
Public Class Form61
    Inherits Form11

    Public Sub New()
        moji = "F"
    End Sub

    Sub Sikimoji61() 'ax=b
        ' Kazu(2) keeps |a| at 2 or more, so the coefficient is never 1 or -1. The right side is
        ' built from the answer, which keeps x whole.
        Dim a = Kazu(2), x = Kazu()
        dai = Kou(a, "x", True) & "=" & a * x
        kota = "x=" & x
    End Sub

    Sub Sikimoji62() 'ax+b=c
        Dim a = Kazu(2), b = Kazu(), x = Kazu()
        dai = Kou(a, "x", True) & Kou(b, "") & "=" & a * x + b
        kota = "x=" & x
    End Sub

    Sub Sikimoji63() 'b+ax=c
        Dim a = Kazu(2), b = Kazu(), x = Kazu()
        dai = Kou(b, "", True) & Kou(a, "x") & "=" & a * x + b
        kota = "x=" & x
    End Sub

    Sub Sikimoji64() 'ax=bx+c
        Dim a, b, x As Integer
        Do
            a = Kazu() : b = Kazu() : x = Kazu()
        Loop While a = b Or Math.Abs((a - b) * x) > 99
        dai = Kou(a, "x", True) & "=" & Kou(b, "x", True) & Kou((a - b) * x, "")
        kota = "x=" & x
    End Sub

    Sub Sikimoji65() 'ax+b=cx+d
        Dim a, b, c, x As Integer
        Do
            a = Kazu() : b = Kazu() : c = Kazu() : x = Kazu()
        Loop While a = c Or Math.Abs((a - c) * x + b) > 99
        dai = Kou(a, "x", True) & Kou(b, "") & "=" & Kou(c, "x", True) & Kou((a - c) * x + b, "")
        kota = "x=" & x
    End Sub

    Sub Sikimoji66() 'a(x+b)=c
        Dim a, b, x As Integer
        Do
            a = Kazu(2) : b = Kazu() : x = Kazu()
        Loop While Math.Abs(a * (x + b)) > 99
        ' Kou with "(" writes the coefficient before the bracket, so a = -3 reads "-3(". Since |a|
        ' is at least 2, a bare "(" never appears.
        dai = Kou(a, "(", True) & "x" & Kou(b, "") & ")=" & a * (x + b)
        kota = "x=" & x
    End Sub

    Sub Sikimoji67() 'a(x+b)=cx+d
        Dim a, b, c, x As Integer
        Do
            a = Kazu(2) : b = Kazu() : c = Kazu() : x = Kazu()
        Loop While a = c Or Math.Abs(a * (x + b) - c * x) > 99
        dai = Kou(a, "(", True) & "x" & Kou(b, "") & ")=" & Kou(c, "x", True) & Kou(a * (x + b) - c * x, "")
        kota = "x=" & x
    End Sub
End Class
