''' <summary>
''' 方程式③ 移項と化単 分数: kinds G1 to G7; G1 to G3 have fraction answers, G4 to G7 fractions in
''' the equation and whole answers.
''' </summary>
Public Class Form71
    Inherits Form11

    Public Sub New()
        moji = "G"
    End Sub

    Sub Sikimoji71() 'ax=b
        Dim a, b As Integer
        ' Redrawn while a divides b, so the answer b/a is never whole: a=3, b=7 passes and the
        ' answer is Bunsu(7, 3).
        Do
            a = Kazu(2) : b = Kazu()
        Loop While b Mod a = 0
        dai = Kou(a, "x", True) & "=" & b
        kota = "x=" & Bunsu(b, a)
    End Sub

    Sub Sikimoji72() 'ax+b=c
        Dim a, b, c As Integer
        Do
            a = Kazu(2) : b = Kazu() : c = Kazu()
        Loop While (c - b) Mod a = 0
        dai = Kou(a, "x", True) & Kou(b, "") & "=" & c
        kota = "x=" & Bunsu(c - b, a)
    End Sub

    Sub Sikimoji73() 'ax+b=cx+d
        Dim a, b, c, d As Integer
        Do
            a = Kazu() : b = Kazu() : c = Kazu() : d = Kazu()
        Loop While a = c OrElse (d - b) Mod (a - c) = 0
        dai = Kou(a, "x", True) & Kou(b, "") & "=" & Kou(c, "x", True) & Kou(d, "")
        kota = "x=" & Bunsu(d - b, a - c)
    End Sub

    Sub Sikimoji74() '#x/a#=b
        Dim a = rnd.Next(2, 10), b = Kazu()
        dai = "#x/" & a & "#=" & b
        kota = "x=" & a * b
    End Sub

    Sub Sikimoji75() '#x/a#+b=c
        Dim a, b, c As Integer
        Do
            a = rnd.Next(2, 10) : b = Kazu() : c = Kazu()
        Loop While Math.Abs(a * (c - b)) > 99
        dai = "#x/" & a & "#" & Kou(b, "") & "=" & c
        kota = "x=" & a * (c - b)
    End Sub

    Sub Sikimoji76() '#p/q#x=c
        Dim p, q As Integer
        Bunbo(p, q)
        Dim k = Kazu()
        ' The right side is k·p so that x = k·q gives (p/q)·k·q = k·p exactly.
        dai = FKou(p, q, "x", True) & "=" & k * p
        kota = "x=" & k * q
    End Sub

    Sub Sikimoji77() '#x/a#+#x/b#=c
        Dim a, b, x As Integer
        Do
            a = rnd.Next(2, 10) : b = rnd.Next(2, 10)
            x = Kazu() * a * b \ Kouyaku(a, b)
        Loop While a = b Or Math.Abs(x) > 99
        dai = "#x/" & a & "#+#x/" & b & "#=" & x \ a + x \ b
        kota = "x=" & x
    End Sub
End Class
