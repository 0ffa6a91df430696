''' <summary>
''' 文-③ 文字加減混合: kinds C1 to C7, each term after the first in brackets with its sign.
''' </summary>
Public Class Form31
    Inherits Form11

    Public Sub New()
        moji = "C"
    End Sub

    Sub Sikimoji31() 'ax+(±bx)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu()
        ' Kou without saki gives each bracketed term its own sign, so b = -3 with the letter x
        ' reads "(-3x)" and b = 3 reads "(+3x)".
        dai = Kou(a, m, True) & "+(" & Kou(b, m) & ")"
        kota = Matome(Kou(a + b, m))
    End Sub

    Sub Sikimoji32() 'ax-(±bx)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu()
        dai = Kou(a, m, True) & "-(" & Kou(b, m) & ")"
        ' The bracket is subtracted, so b's sign flips in the answer: a = 2, b = -5 gives 2x-(-5x)
        ' and the answer 7x.
        kota = Matome(Kou(a - b, m))
    End Sub

    Sub Sikimoji33() 'ax+(±bx)-(±cx)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu()
        dai = Kou(a, m, True) & "+(" & Kou(b, m) & ")-(" & Kou(c, m) & ")"
        ' Only the bracket after "-(" is negated: a = 4, b = -2, c = -6 gives 4-2+6 = 8, so the
        ' answer is 8x.
        kota = Matome(Kou(a + b - c, m))
    End Sub

    Sub Sikimoji34() 'ax-(±bx)+(±cx)-(±dx)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & "-(" & Kou(b, m) & ")+(" & Kou(c, m) & ")-(" & Kou(d, m) & ")"
        kota = Matome(Kou(a - b + c - d, m))
    End Sub

    Sub Sikimoji35() 'ax+(±b)-(±cx)-(±d)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & "+(" & Kou(b, "") & ")-(" & Kou(c, m) & ")-(" & Kou(d, "") & ")"
        kota = Matome(Kou(a - c, m) & Kou(b - d, ""))
    End Sub

    Sub Sikimoji36() 'ax-(±by)+(±cx)-(±dy)
        Dim m As String = "", n As String = ""
        Niji(m, n)
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & "-(" & Kou(b, n) & ")+(" & Kou(c, m) & ")-(" & Kou(d, n) & ")"
        ' Both y brackets are subtracted, so their sum is -b-d: b = 3, d = -4 gives -3+4 = 1,
        ' which Kou writes as the bare letter.
        kota = Matome(Kou(a + c, m) & Kou(-b - d, n))
    End Sub

    Sub Sikimoji37() 'ax^+(±bx)-(±cx^)-(±dx)
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m & "^", True) & "+(" & Kou(b, m) & ")-(" & Kou(c, m & "^") & ")-(" & Kou(d, m) & ")"
        ' The letter with "^" and the bare letter are collected apart, and Matome gives "0" when
        ' both sums are zero.
        kota = Matome(Kou(a - c, m & "^") & Kou(b - d, m))
    End Sub
End Class
