''' <summary>
''' 方程式① 移項のみ: kinds E1 to E7, each answer a whole number.
''' </summary>
Public Class Form51
    Inherits Form11

    Public Sub New()
        moji = "E"
    End Sub

    Sub Sikimoji51() 'x+a=b
        Dim a = Kazu(), b = Kazu()
        ' Kou puts the sign before a, so a = -4 and b = 3 give "x-4=3" and x = 7. Kazu never
        ' returns 0, so the constant is never dropped.
        dai = "x" & Kou(a, "") & "=" & b
        kota = "x=" & (b - a)
    End Sub

    Sub Sikimoji52() 'a+x=b
        Dim a = Kazu(), b = Kazu()
        dai = Kou(a, "", True) & "+x=" & b
        kota = "x=" & (b - a)
    End Sub

    Sub Sikimoji53() 'b=x+a
        Dim a = Kazu(), b = Kazu()
        dai = b & "=x" & Kou(a, "")
        kota = "x=" & (b - a)
    End Sub

    Sub Sikimoji54() 'x+a+b=c
        Dim a = Kazu(), b = Kazu(), c = Kazu()
        dai = "x" & Kou(a, "") & Kou(b, "") & "=" & c
        kota = "x=" & (c - a - b)
    End Sub

    Sub Sikimoji55() 'a+b=x+c
        Dim a = Kazu(), b = Kazu(), c = Kazu()
        dai = Kou(a, "", True) & Kou(b, "") & "=x" & Kou(c, "")
        kota = "x=" & (a + b - c)
    End Sub

    Sub Sikimoji56() '(k+1)x+a=kx+b
        ' Drawing k from 1 to 8 keeps both x coefficients at least 1. Subtracting kx from both
        ' sides leaves one x, so x = b - a.
        Dim k = rnd.Next(1, 9), a = Kazu(), b = Kazu()
        dai = Kou(k + 1, "x", True) & Kou(a, "") & "=" & Kou(k, "x", True) & Kou(b, "")
        kota = "x=" & (b - a)
    End Sub

    Sub Sikimoji57() 'kx+a=(k+1)x+b
        Dim k = rnd.Next(1, 9), a = Kazu(), b = Kazu()
        dai = Kou(k, "x", True) & Kou(a, "") & "=" & Kou(k + 1, "x", True) & Kou(b, "")
        ' The larger coefficient is on the right, so x = a - b. For example, k = 2, a = 5 and b =
        ' -1 give 2x+5=3x-1 and x = 6.
        kota = "x=" & (a - b)
    End Sub
End Class
