''' <summary>
''' The shared topic screen. moji names the topic: Button1 to Button7 make five distinct problems
''' of kinds 1 to 7 through Dispatcher.Tukuru and draw them as Form41.mon1 does, and Button8 draws
''' their answers as Form41.Button7 does. Form11 itself is topic A and holds Sikimoji11 to 17; the
''' other topic screens inherit it, set their letter and hold their own seven generators.
''' </summary>
Public Class Form11
    Public moji As String = "A"
    Public mondai(5) As String
    Public monkotas(5) As String
    ''' <summary>
    ''' 0 until a set button is pressed, then the kind of the set on screen.
    ''' </summary>
    Public monnum As Integer
    Public dai As String
    Public kota As String
    Public rnd As New System.Random

    Function Midasi() As String
        Select Case moji
            Case "A", "C"
                Return "　次の式を計算しなさい。"
            Case "I"
                Return "　次の比例式の値を求めなさい。"
            Case Else
                Return "　次の方程式の解を求めなさい。"
        End Select
    End Function

    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim na As String = "方程式"
        If moji = "A" Or moji = "C" Then na = "計　算"
        If moji = "I" Then na = "比例式"
        For k = 1 To 7
            Controls("Button" & k).Text = na & moji & k
        Next
        Text = Me.GetType().Name
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click
        Dim k As Integer = CInt(Mid(CType(sender, Button).Name, 7))
        monnum = k
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 5
            ' A problem already in the set is made again.
            Do
                Dim f As Object = Tukuru(moji & k)
                mondai(i) = f.dai
                monkotas(i) = f.kota
            Loop While Array.IndexOf(mondai, mondai(i), 1, i - 1) >= 0
            gyou2(50, 100 * i - 40, "(" & i & ") " & mondai(i), 20)
        Next
        gyou2(0, 0, Mid("１２３４５６７", k, 1) & "." & Midasi(), 20)
        PictureBox1.Image = img
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If monnum = 0 Then
            MessageBox.Show("問題が選ばれていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        For i = 1 To 5
            gyou23(0, 100 * i - 80, "(" & i & ") ", 15)
            gyou23(0, 100 * i - 40, monkotas(i), 15)
        Next
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' A coefficient from sita to 9 with a random sign.
    ''' </summary>
    Function Kazu(Optional sita As Integer = 1) As Integer
        Kazu = rnd.Next(sita, 10)
        If rnd.Next(0, 2) < 1 Then Kazu = -1 * Kazu
    End Function

    ''' <summary>
    ''' The letter: x six times in ten, else a or b, as Sikimoji41 picks.
    ''' </summary>
    Function Kouho() As String
        Select Case rnd.Next(0, 10)
            Case 0 To 5
                Return "x"
            Case 6
                Return "a"
            Case Else
                Return "b"
        End Select
    End Function

    ''' <summary>
    ''' The term n·m: a coefficient 1 is the letter alone and -1 is "-" and the letter, a zero term
    ''' is dropped, and a term that is not the first (saki) carries "+" when positive. m = ""
    ''' gives the number itself.
    ''' </summary>
    Function Kou(n As Integer, m As String, Optional saki As Boolean = False) As String
        If n = 0 Then Return ""
        Kou = n.ToString & m
        If m <> "" And n = 1 Then Kou = m
        If m <> "" And n = -1 Then Kou = "-" & m
        If n > 0 And Not saki Then Kou = "+" & Kou
    End Function

    ''' <summary>
    ''' An answer from its terms: no leading "+", and "0" when every term is dropped.
    ''' </summary>
    Function Matome(s As String) As String
        If s = "" Then Return "0"
        If Strings.Left(s, 1) = "+" Then Return Mid(s, 2)
        Return s
    End Function

    Function Kouyaku(a As Integer, b As Integer) As Integer
        a = Math.Abs(a) : b = Math.Abs(b)
        Do While b <> 0
            Dim t As Integer = a Mod b
            a = b : b = t
        Loop
        Return a
    End Function

    ''' <summary>
    ''' p/q reduced, written #p/q# with the sign in front; a whole value is written whole.
    ''' </summary>
    Function Bunsu(p As Integer, q As Integer) As String
        Dim y As Integer = Kouyaku(p, q)
        p = p \ y : q = q \ y
        If q < 0 Then p = -p : q = -q
        If q = 1 Then Return p.ToString
        If p < 0 Then Return "-#" & -p & "/" & q & "#"
        Return "#" & p & "/" & q & "#"
    End Function

    ''' <summary>
    ''' The term (p/q)·m for a reduced fraction, signed as Kou signs its terms.
    ''' </summary>
    Function FKou(p As Integer, q As Integer, m As String, Optional saki As Boolean = False) As String
        FKou = "#" & Math.Abs(p) & "/" & q & "#" & m
        If p < 0 Then Return "-" & FKou
        If Not saki Then FKou = "+" & FKou
    End Function

    ''' <summary>
    ''' The term (n/10)·m written as a decimal to one place, signed as Kou signs its terms.
    ''' </summary>
    Function Syou(n As Integer, Optional m As String = "", Optional saki As Boolean = True) As String
        If n = 0 And Not saki Then Return ""
        Syou = (n / 10D).ToString & m
        If n > 0 And Not saki Then Syou = "+" & Syou
    End Function

    ''' <summary>
    ''' A fraction p/q in lowest terms with q from 2 to 9, p from 1 to 9 and a random sign.
    ''' </summary>
    Sub Bunbo(ByRef p As Integer, ByRef q As Integer)
        Do
            p = rnd.Next(1, 10) : q = rnd.Next(2, 10)
        Loop Until Kouyaku(p, q) = 1
        If rnd.Next(0, 2) < 1 Then p = -1 * p
    End Sub

    Sub Sikimoji11() 'ax+bx+cx+dx
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & Kou(b, m) & Kou(c, m) & Kou(d, m)
        kota = Matome(Kou(a + b + c + d, m))
    End Sub

    Sub Sikimoji12() 'ax+b+cx+d
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & Kou(b, "") & Kou(c, m) & Kou(d, "")
        kota = Matome(Kou(a + c, m) & Kou(b + d, ""))
    End Sub

    Sub Sikimoji13() 'a+bx+c+dx
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, "", True) & Kou(b, m) & Kou(c, "") & Kou(d, m)
        kota = Matome(Kou(b + d, m) & Kou(a + c, ""))
    End Sub

    Sub Sikimoji14() 'ax+b+c+dx
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & Kou(b, "") & Kou(c, "") & Kou(d, m)
        kota = Matome(Kou(a + d, m) & Kou(b + c, ""))
    End Sub

    Sub Sikimoji15() 'a+bx+cx+d
        Dim m As String = Kouho()
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, "", True) & Kou(b, m) & Kou(c, m) & Kou(d, "")
        kota = Matome(Kou(b + c, m) & Kou(a + d, ""))
    End Sub

    ''' <summary>
    ''' The two letters of A6, A7 and C6: a and b, or x and y.
    ''' </summary>
    Sub Niji(ByRef m As String, ByRef n As String)
        If rnd.Next(0, 2) < 1 Then m = "a" : n = "b" Else m = "x" : n = "y"
    End Sub

    Sub Sikimoji16() 'ax+by+cx+dy
        Dim m As String = "", n As String = ""
        Niji(m, n)
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & Kou(b, n) & Kou(c, m) & Kou(d, n)
        kota = Matome(Kou(a + c, m) & Kou(b + d, n))
    End Sub

    Sub Sikimoji17() 'ax+by+cy+dx
        Dim m As String = "", n As String = ""
        Niji(m, n)
        Dim a = Kazu(), b = Kazu(), c = Kazu(), d = Kazu()
        dai = Kou(a, m, True) & Kou(b, n) & Kou(c, n) & Kou(d, m)
        kota = Matome(Kou(a + d, m) & Kou(b + c, n))
    End Sub
End Class
