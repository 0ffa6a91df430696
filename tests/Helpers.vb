Imports System.Reflection
Imports Moto = _1年文字計算印刷.My.MyProject

''' <summary>
''' Shared by the tests: the program's default instances, the answering of the modal dialogs a
''' click meets, and a look at what an image holds.
''' </summary>
Friend Module Helpers
    Friend ReadOnly Property Forms As Moto.MyForms
        Get
            Return Moto.Forms
        End Get
    End Property

    ''' <summary>
    ''' Runs sousa and answers each modal dialog it opens, in turn, with the next of kotae. Hands
    ''' back the text each dialog showed (its caption and message).
    ''' </summary>
    Function Kotaeru(sousa As Action, ParamArray kotae() As DialogResult) As List(Of String)
        Dim mita As New List(Of String)
        Dim mae As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Modal AndAlso Not mae.Contains(f) AndAlso f.Visible Then
                        Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        mita.Add(f.GetType().Name & ":" & f.Text & ":" & If(fld Is Nothing, "", CStr(fld.GetValue(f))))
                        mae.Add(f)
                        f.DialogResult = If(mita.Count <= kotae.Length, kotae(mita.Count - 1), DialogResult.Cancel)
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
        Try
            sousa()
        Finally
            t.Stop()
        End Try
        Return mita
    End Function
End Module

''' <summary>
''' An exact fraction n/d in lowest terms, d > 0.
''' </summary>
Public Structure Q
    Public n As Long
    Public d As Long
    Sub New(n As Long, Optional d As Long = 1)
        If d = 0 Then Throw New DivideByZeroException()
        Dim a = Math.Abs(n), b = Math.Abs(d)
        Do While b <> 0
            Dim t = a Mod b : a = b : b = t
        Loop
        If a = 0 Then a = 1
        If d < 0 Then n = -n : d = -d
        Me.n = n \ a : Me.d = d \ a
    End Sub
    Shared Operator +(a As Q, b As Q) As Q
        Return New Q(a.n * b.d + b.n * a.d, a.d * b.d)
    End Operator
    Shared Operator -(a As Q, b As Q) As Q
        Return New Q(a.n * b.d - b.n * a.d, a.d * b.d)
    End Operator
    Shared Operator *(a As Q, b As Q) As Q
        Return New Q(a.n * b.n, a.d * b.d)
    End Operator
    Shared Operator /(a As Q, b As Q) As Q
        Return New Q(a.n * b.d, a.d * b.n)
    End Operator
    Public Overrides Function ToString() As String
        Return n & "/" & d
    End Function
End Structure

''' <summary>
''' Reads the program's problem markup exactly: numbers and one-place decimals, the letters a, b,
''' x and y (x^ squared, ab a product), brackets ( ) and Í Ì, #num/den# fractions, and a
''' coefficient or bracket standing before a letter or bracket as a product.
''' </summary>
Public Class Siki
    Private ReadOnly s As String
    Private i As Integer
    Private naka As Boolean
    Private ReadOnly atai As Dictionary(Of Char, Q)

    Private Sub New(s As String, atai As Dictionary(Of Char, Q))
        Me.s = s : Me.atai = atai
    End Sub

    Shared Function Yomu(s As String, Optional atai As Dictionary(Of Char, Q) = Nothing) As Q
        Dim p As New Siki(s, If(atai, New Dictionary(Of Char, Q)))
        Dim v = p.Kou()
        If p.i <> s.Length Then Throw New FormatException("unread text in " & s & " at " & p.i)
        Return v
    End Function

    Private Function Mae() As Char
        Return If(i < s.Length, s(i), ChrW(0))
    End Function

    Private Function Kou() As Q
        Dim v As New Q(0)
        Do
            Dim fugo As Long = 1
            If Mae() = "+"c Then
                i += 1
            ElseIf Mae() = "-"c Then
                fugo = -1 : i += 1
            End If
            Dim t As New Q(fugo)
            Dim kazu = 0
            Do While "0123456789abxy(Í#".IndexOf(Mae()) >= 0 And Not (naka And Mae() = "#"c)
                t = t * Inshi() : kazu += 1
            Loop
            If kazu = 0 Then Throw New FormatException("no term in " & s & " at " & i)
            v = v + t
        Loop While Mae() = "+"c Or Mae() = "-"c
        Return v
    End Function

    Private Function Inshi() As Q
        Dim c = Mae()
        If Char.IsDigit(c) Then
            Dim j = i
            Do While Char.IsDigit(Mae()) Or Mae() = "."c
                i += 1
            Loop
            Dim t = s.Substring(j, i - j)
            Dim ten = t.IndexOf("."c)
            If ten < 0 Then Return New Q(CLng(t))
            Return New Q(CLng(t.Replace(".", "")), CLng(10 ^ (t.Length - ten - 1)))
        End If
        i += 1
        If c = "("c Or c = "Í"c Then
            Dim v = Kou()
            If Mae() <> ")"c And Mae() <> "Ì"c Then Throw New FormatException("unclosed bracket in " & s)
            i += 1
            Return v
        End If
        If c = "#"c Then
            naka = True
            Dim ue = Kou()
            If Mae() <> "/"c Then Throw New FormatException("no / in " & s)
            i += 1
            Dim sita = Kou()
            If Mae() <> "#"c Then Throw New FormatException("no closing # in " & s)
            naka = False
            i += 1
            Return ue / sita
        End If
        Dim m = atai(c)
        If Mae() = "^"c Then i += 1 : m = m * m
        Return m
    End Function
End Class

Partial Friend Module Helpers
    ReadOnly Basyo() As Dictionary(Of Char, Q) = {
        New Dictionary(Of Char, Q) From {{"x"c, New Q(2)}, {"y"c, New Q(-3)}, {"a"c, New Q(5)}, {"b"c, New Q(7)}},
        New Dictionary(Of Char, Q) From {{"x"c, New Q(-7, 3)}, {"y"c, New Q(11, 2)}, {"a"c, New Q(-4)}, {"b"c, New Q(13, 5)}}}

    ''' <summary>
    ''' Asserts that kota is the right answer of dai for its topic: an expression equal to dai at
    ''' two sets of letter values (A, C, D), a solution of the equation (E to H), or a value that
    ''' makes the outer and inner products of the proportion equal (I). Hands back the answer's
    ''' value for equations and proportions.
    ''' </summary>
    Function Tadasii(code As String, dai As String, kota As String) As Q
        Dim moji = code(0)
        If "ACD".IndexOf(moji) >= 0 Then
            For Each atai In Basyo
                Dim hidari = Siki.Yomu(dai, atai), migi = Siki.Yomu(kota, atai)
                Assert.True(hidari.Equals(migi), code & ": " & dai & " ≠ " & kota)
            Next
            Return New Q(0)
        End If
        Assert.StartsWith("x=", kota)
        Dim x = Siki.Yomu(kota.Substring(2))
        Dim atai1 As New Dictionary(Of Char, Q) From {{"x"c, x}}
        Dim ryou = dai.Split("="c)
        Assert.Equal(2, ryou.Length)
        If moji = "I"c Then
            Dim h = ryou(0).Split(":"c), m = ryou(1).Split(":"c)
            Dim soto = Siki.Yomu(h(0), atai1) * Siki.Yomu(m(1), atai1)
            Dim uti = Siki.Yomu(h(1), atai1) * Siki.Yomu(m(0), atai1)
            Assert.True(soto.Equals(uti), code & ": " & dai & " with " & kota)
        Else
            Assert.True(Siki.Yomu(ryou(0), atai1).Equals(Siki.Yomu(ryou(1), atai1)), code & ": " & dai & " with " & kota)
        End If
        Return x
    End Function

    ''' <summary>
    ''' Asserts the way an answer is written: no coefficient 1 or 0 before a letter, no leading
    ''' "+", no "+-", and every fraction reduced with a denominator over 1 and its sign in front.
    ''' </summary>
    Sub Katati(code As String, kota As String)
        Dim sou = kota
        If sou.StartsWith("x=") Then sou = sou.Substring(2)
        Assert.False(Text.RegularExpressions.Regex.IsMatch(sou, "(?<![0-9.])[01][abxy]"), code & ": " & kota)
        Assert.False(sou.StartsWith("+") Or sou.Contains("+-") Or sou = "", code & ": " & kota)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sou, "#([^/#]*)/([^#]*)#")
            Assert.Matches("^[0-9]+$", m.Groups(1).Value)
            Dim p = CLng(m.Groups(1).Value), q = CLng(m.Groups(2).Value)
            Assert.True(q > 1 And New Q(p, q).d = q, code & ": " & kota)
        Next
    End Sub

    ''' <summary>
    ''' Counts the pixels in r that are neither white nor transparent.
    ''' </summary>
    Function Sumi(e As Image, r As Rectangle) As Integer
        Dim b = CType(e, Bitmap)
        Sumi = 0
        For y = Math.Max(r.Top, 0) To Math.Min(r.Bottom, b.Height) - 1
            For x = Math.Max(r.Left, 0) To Math.Min(r.Right, b.Width) - 1
                Dim c = b.GetPixel(x, y)
                If c.A > 0 And (c.R < 200 Or c.G < 200 Or c.B < 200) Then Sumi += 1
            Next
        Next
    End Function

    ''' <summary>
    ''' The right end of the ink in r, or -1 where r holds none.
    ''' </summary>
    Function Migihasi(e As Image, r As Rectangle) As Integer
        Migihasi = -1
        For x = r.Left To r.Right - 1
            If Sumi(e, New Rectangle(x, r.Top, 1, r.Height)) > 0 Then Migihasi = x
        Next
    End Function

    ''' <summary>
    ''' Whether a visible form of the named class is open.
    ''' </summary>
    Function Hiraku(namae As String) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = namae And f.Visible)
    End Function
End Module
