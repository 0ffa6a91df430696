''' <summary>
''' 方程式④ 係数0.1X±A=B X、A 分数: kinds H1 to H7, decimals to one place and fractions.
''' </summary>
Public Class Form81
    Inherits Form11

    Public Sub New()
        moji = "H"
    End Sub

    Sub Sikimoji81() '0.ax=b
        Dim a = rnd.Next(1, 10), x = Kazu()
        ' Both sides are built from the same a, and the right side from a·x, so x solves it
        ' exactly: a=3, x=-4 gives Syou(3, "x") on the left and Syou(-12) on the right.
        dai = Syou(a, "x") & "=" & Syou(a * x)
        kota = "x=" & x
    End Sub

    Sub Sikimoji82() '0.ax+b=c
        Dim a = rnd.Next(1, 10), b = Kazu(), x = Kazu()
        dai = Syou(a, "x") & Syou(b, "", False) & "=" & Syou(a * x + b)
        kota = "x=" & x
    End Sub

    Sub Sikimoji83() '0.ax+b=0.cx+d
        Dim a, b, c, x As Integer
        Do
            a = rnd.Next(1, 10) : c = rnd.Next(1, 10)
        Loop While a = c
        b = Kazu() : x = Kazu()
        ' The right constant (a−c)·x + b is the value that balances both sides at x, whatever
        ' scale Syou gives its values: a=7, c=2, x=3, b=5 gives 20.
        dai = Syou(a, "x") & Syou(b, "", False) & "=" & Syou(c, "x") & Syou((a - c) * x + b, "", False)
        kota = "x=" & x
    End Sub

    Sub Sikimoji84() '#p/q#x+a=b
        Dim p, q As Integer
        Bunbo(p, q)
        Dim k = Kazu(), a = Kazu()
        dai = FKou(p, q, "x", True) & Kou(a, "") & "=" & k * p + a
        kota = "x=" & k * q
    End Sub

    Sub Sikimoji85() '#p/q#x+#r/s#=b
        Dim p, q, r, s As Integer
        Bunbo(p, q)
        Bunbo(r, s)
        Dim b = Kazu()
        dai = FKou(p, q, "x", True) & FKou(r, s, "") & "=" & b
        ' x = (b − r/s)·q/p, written over one denominator as (b·s − r)·q / (s·p): p/q=1/2,
        ' r/s=1/3, b=2 gives Bunsu(10, 3).
        kota = "x=" & Bunsu((b * s - r) * q, s * p)
    End Sub

    Sub Sikimoji86() '#p/q#x=#r/s#x+a
        Dim p, q, r, s, n, d, k As Integer
        Do
            Bunbo(p, q)
            Bunbo(r, s)
            ' p/q - r/s = n/d in lowest terms; x = k·d makes a = k·n whole.
            n = p * s - r * q : d = q * s
            Dim y As Integer = Kouyaku(n, d)
            If n <> 0 Then n = n \ y : d = d \ y
            k = Kazu()
        Loop While n = 0 OrElse Math.Abs(k * d) > 99 OrElse Math.Abs(k * n) > 99
        dai = FKou(p, q, "x", True) & "=" & FKou(r, s, "x", True) & Kou(k * n, "")
        kota = "x=" & k * d
    End Sub

    Sub Sikimoji87() '0.ax+#p/q#=b
        Dim a, x, p, q As Integer
        ' Made again until a·x/10 + p/q is whole.
        Do
            a = rnd.Next(1, 10) : x = Kazu()
            Bunbo(p, q)
        Loop While (a * x * q + 10 * p) Mod (10 * q) <> 0
        ' This integer division is exact, because the loop ends only when 10·q divides a·x·q +
        ' 10·p.
        dai = Syou(a, "x") & FKou(p, q, "") & "=" & (a * x * q + 10 * p) \ (10 * q)
        kota = "x=" & x
    End Sub
End Class
