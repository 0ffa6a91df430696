' Builds a worksheet of up to 30 calculation problems as a bitmap, shows it in PictureBox1, and
' lets the user print it or copy it to the clipboard. Form46_Load picks bold or regular fonts from
' Form45.RadioButton1, copies the problem arrays from Form45, clears img to white and lays out
' every problem by calling gyou2. gyou2 reads an inline markup string one character at a time and
' draws text, superscripts, roots and stacked fractions onto img through g, wrapping by width. The
' finished img becomes PictureBox1.Image, which Button1_Click prints stretched to the page margins
' and a click copies to the clipboard.
Imports System.Drawing.Printing
Public Class Form46
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public 1300x1935 surface with its own Graphics; the worksheet built in this file is drawn on
    ''' img instead.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)    '描画領域
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The worksheet page, 1300x1935 pixels. Every gyou2 call and Load's separator lines draw
    ''' through g, and img itself becomes PictureBox1.Image, so printing and clipboard copy read
    ''' this same bitmap.
    ''' </summary>
    Dim img As New Bitmap(1300, 1935)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300x600 surface that gyou23 and kakko draw on through g3, kept apart from the
    ''' worksheet page.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font set; Form46_Load copies three of these into fonttype1..3, so glyph sizes here set
    ''' the pixel advances the renderers assume, such as 14 or 28 per character.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, repeating-decimal arc and answer line below.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random
    ''' <summary>
    ''' Arrays indexed 1..100 by Form46_Load, which copies them from Form45; slot 0 is never filled.
    ''' Load reads mondai up to index 90 and za up to index 60.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' Nothing until Form46_Load assigns them, so gyou2 and gyou23 must only run after that
    ''' selection. fonttype1 is the main text font, fonttype2 the small one for raised digits and
    ''' fonttype3 the italic one for letters.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Public za(100) As String
    ''' <summary>
    ''' Counts the bytes a string takes in Shift_JIS. The renderers compare this with the character
    ''' count to tell narrow from wide characters: "3" gives 1 byte for 1 character, while a
    ''' full-width kanji gives 2.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger. For
    ''' example, sRight("12345", 2) gives "45" and sRight("ab", 5) gives "ab". A Nothing string or a
    ''' negative length throws.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length.
    ''' For example, sLeft("12345", 2) gives "12". A negative length makes Substring throw.
    ''' </summary>
    Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Prints the current worksheet image. The print dialog is shown first and then the page setup
    ''' dialog, and cancelling either one returns without printing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument
        ' The handler prints the whole worksheet as one page.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdlg As New PrintDialog
        pdlg.Document = pd

        Dim pdstp As New PageSetupDialog
        pdstp.Document = pd
        ' Set after Document is assigned so that the page setup dialog opens with 150-unit margins
        ' on every side; PageSettings margins are in hundredths of an inch, so 150 is 1.5 inches.
        pdstp.PageSettings.Margins.Top = 150
        pdstp.PageSettings.Margins.Bottom = 150
        pdstp.PageSettings.Margins.Right = 150
        pdstp.PageSettings.Margins.Left = 150
        If pdlg.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        If pdstp.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        pd.Print()
    End Sub
    ''' <summary>
    ''' Stretches PictureBox1.Image into MarginBounds without keeping its aspect ratio, so the
    ''' 1300x1935 page is scaled to fill the area inside the margins.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim r As Rectangle
        r = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, r)
        ' One call draws everything, so no further pages are requested.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Renders a "{" into a 30x60 white tile, then stretches it onto g3 at width 30 and height bai.
    ''' This lets the brace grow to span several lines, for example bai = 120 doubles it. The
    ''' -10/-13 offset moves the tile so the glyph lines up with (xx, yy). The white tile paints
    ''' over anything beneath it.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto the worksheet surface g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Draws markup string st starting at (xx, yy) onto the worksheet. Each pass reads the first
    ''' character of st and removes it at the end of the pass. lt is the pen offset from xx in
    ''' pixels, and c counts width units, 1 for narrow characters and 2 for wide ones. A line wraps
    ''' when c reaches su*2 or lt passes 27*su, and each wrap moves yy down 40 pixels.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim imgys As New Bitmap(50, 100)
        Dim gys As Graphics = Graphics.FromImage(imgys)
        Dim lt, i, j, k, p, q, a, r, s, m, c, o, n As Integer
        Dim ss1, ss2 As String
        ' Toggled by the two marker characters tested first in the loop. While True, plain
        ' denominator characters in a fraction are drawn 4 pixels lower (yy-8 instead of yy-12),
        ' and it stays set across later fractions until turned off.
        Dim fp As Boolean = False

        ' j is the line pitch for wrapping. Adding 12 to yy makes the caller's yy the top of the
        ' first line, because most glyphs below are drawn at yy-12.
        j = 40
        yy = 12 + yy
        lt = 0
        c = 0
        ' The loop bound is taken once from st's starting length. Branches that swallow a
        ' multi-character construct remove those characters and append spaces to st, so the string
        ' never runs out before the loop ends. The spare spaces are drawn as ordinary narrow
        ' blanks.
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                fp = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fp = False
            ElseIf (Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{") Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + lt, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    lt += 22
                Else
                    lt = lt + 15
                End If
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then   '(
                ' The bracket is drawn into a 50x100 white tile that is stretched to 50x200 on the
                ' page. This doubles its height so it spans a stacked fraction, and the white tile
                ' covers what lies under it.
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgys, xx + lt + 5, yy - 12, 50, 200)
                lt += 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then   ')
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgys, xx + lt + 3, yy - 12, 50, 200)
                lt += 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then   '{
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgys, xx + lt + 5, yy - 12, 50, 200)
                lt += 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then   '}
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgys, xx + lt + 3, yy - 12, 50, 200)
                lt += 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then      ''開平
                ' Root construct: the text up to the next "&" is the radicand. For "&2&" at lt =
                ' 0, √ is drawn at xx+3 and "2" at xx+22. Then lt becomes 0+16+24 = 40, c grows by
                ' 2, and the overline runs from xx+24 to xx+40. A missing closing "&" makes
                ' IndexOf return -1, and Strings.Left then throws.
                st = st.Remove(0, 1)
                ' Removes the marker and the enclosed text and adds spaces in their place. The
                ' closing marker is left for the Remove at the end of the pass.
                st = st & "   "
                a = st.IndexOf("&")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g.DrawString("√", fonttype1, Brushes.Black, xx + lt + 3, yy)
                g.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3 + 19, yy)
                lt = lt + ss1.Length * 16 + 24
                c = c + ss1.Length + 1
                g.DrawLine(pen1b, xx + lt - (ss1.Length * 16), yy + 1, xx + lt, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then      ''開立
                ' Same delimited scan as the root branch, but only the enclosed text is drawn, at
                ' 16 pixels per character, with no sign or overline.
                st = st.Remove(0, 1)
                st = st & "   "
                a = st.IndexOf("@")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3, yy)
                lt = lt + ss1.Length * 16
                c = c + ss1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then      ''無限小数
                ' Draws the enclosed digits, then draws a small arc (start angle 185 degrees,
                ' sweep 170) above them. The arc is centred about half the text width back from
                ' the new pen position, so for 2 digits it starts 24 pixels left of it.
                st = st.Remove(0, 1)
                st = st & "   "
                a = st.IndexOf("¢")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3, yy)
                lt = lt + ss1.Length * 16
                c = c + ss1.Length
                g.DrawArc(pen1b, xx + lt - (ss1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then      ''+-
                ' Stacks "+" over "-" by drawing them 10 pixels apart vertically in one 17-pixel
                ' slot.
                g.DrawString("+", fonttype1, Brushes.Black, xx + lt + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + lt + 3, yy + 8)
                lt = lt + 17
                c = c + 1
            ElseIf Strings.Left(st, 1) = "^" Then     ''2乗
                ' Draws a raised small "2" in fonttype2 at the current baseline. The two branches
                ' below draw "2" and "3" 12 pixels higher.
                g.DrawString("2", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then     ''2乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + lt + 3, yy - 12)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then     ''3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + lt + 3, yy - 12)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "#" Then       ''仮分数
                ' Fraction construct "#num/den#". ss1 takes the text before "/", ss2 the text up
                ' to the closing "#", and both are removed from st with spaces appended. For
                ' "#3/4#", ss1 = "3" and ss2 = "4". A missing "/" or closing "#" makes
                ' Strings.Left throw.
                st = st.Remove(0, 1)
                st = st & "  "
                a = st.IndexOf("/")                   '分子
                ss1 = Strings.Left(st, a)
                st = st.Remove(0, a + 1)
                st = st & "                   " & "　  "
                a = st.IndexOf("#")                  '分母
                ss2 = Strings.Left(st, a)
                st = st.Remove(0, a)
                st = st & "                    " & "　 "
                lt += 2
                ' A numerator of "0" draws just 0, and a denominator of "1" draws the numerator as
                ' a whole number. Both cases skip the bar and keep to one line.
                If ss1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + lt, yy)
                    lt += 15
                    c = c + 1
                ElseIf ss2 = "1" Then
                    g.DrawString(ss1, fonttype1, Brushes.Black, xx + lt, yy)
                    lt += ss1.Length * 15
                    c = c + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    p = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    a = xx + lt + 5
                    r = 0
                    s = 0
                    m = 0
                    o = 0
                    q = 0
                    For n = 0 To ss1.Length - 1
                        ' A root in the numerator records k as where the radicand starts. It also
                        ' records m as the number of characters from the root to the end, so the
                        ' overline later spans 15*m-7 pixels.
                        If ss1.Substring(n, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, a + p, yy - 12)
                            s = a + 15 + 5
                            a = a + 15 + 2
                            r = 6
                            o = 2
                            k = a
                            m = ss1.Length - ss1.IndexOf("√")
                        ElseIf ss1.Substring(n, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, a + p, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, a + p, yy - 4)
                            a = a + 14
                        ElseIf ss1.Substring(n, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, a + p + 4, yy - 12)
                            a = a + 10
                        ElseIf ss1.Substring(n, 1) >= "a" And ss1.Substring(n, 1) <= "z" Then
                            g.DrawString(ss1.Substring(n, 1), fonttype3, Brushes.Black, a + p, yy - 12 - 5 + 2)
                            a = a + 14
                        Else
                            g.DrawString(ss1.Substring(n, 1), fonttype1, Brushes.Black, a + p, yy - 12)
                            a = a + 14
                        End If
                        ' After a root, each "+" or "-" updates q to just before that sign. In the
                        ' longer-numerator branch this lets the overline stop there rather than at
                        ' the end.
                        If r = 6 Then
                            If ss1.Substring(n, 1) = "+" Or ss1.Substring(n, 1) = "-" Then
                                q = a + 5 - 14
                            End If
                        End If
                    Next
                    If ss1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, k + p, yy - 11, k + p + (15 * m) - 7, yy - 11)
                    End If

                    ' Denominator characters sit 23 pixels below the numerator at a 15-pixel
                    ' pitch. The two root markers draw √ with a short overline, 10 or 25 pixels
                    ' long, and set fp so the following digits drop 4 pixels.
                    For n = 0 To ss2.Length - 1
                        If ss2.Substring(n, 1) >= "a" And ss2.Substring(n, 1) <= "z" Then
                            g.DrawString(ss2.Substring(n, 1), fonttype3, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(n, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(n, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 8)
                            fp = True
                            g.DrawLine(pen1b, xx + lt + 15 + (15 * (n + 1)), 25 + yy - 9, xx + lt + 15 + (15 * (n + 1)) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(n, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 8)
                            fp = True
                            g.DrawLine(pen1b, xx + lt + 15 + (15 * (n + 1)), 25 + yy - 9, xx + lt + 15 + (15 * (n + 1)) + 25, 25 + yy - 9)
                        Else
                            If fp = False Then
                                g.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12)
                                g.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12)
                            Else
                                g.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar width comes from the longer denominator at 13 pixels per character
                    ' plus 5, and lt moves past the bar plus 12 pixels of gap.
                    q = ss2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + lt + 5, 25 + yy - 12, xx + lt + q + 13, 25 + yy - 12)
                    lt += q + 7 + 5
                    c = c + ss2.ToString.Length + 1
                Else
                    ' Numerator as long as or longer than the denominator: the numerator starts
                    ' flush at a, and p shifts the denominator right instead. For "#3/4#", p = 0,
                    ' q = 19, the bar is 21 pixels wide and lt grows by 26.
                    p = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    a = xx + lt + 5
                    r = 0
                    s = 0
                    m = 0
                    o = 0
                    q = 0
                    For n = 0 To ss1.Length - 1
                        If ss1.Substring(n, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, a, yy - 12)
                            s = a + 15 + 5
                            a = a + 15 + 2
                            r = 6
                            o = 2
                        ElseIf ss1.Substring(n, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, a, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, a, yy - 4)
                            a = a + 14
                        ElseIf ss1.Substring(n, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, a + 4, yy - 12)
                            a = a + 10
                        ElseIf ss1.Substring(n, 1) >= "a" And ss1.Substring(n, 1) <= "z" Then
                            g.DrawString(ss1.Substring(n, 1), fonttype3, Brushes.Black, a, yy - 12 - 5 + 2)
                            a = a + 14
                        Else
                            g.DrawString(ss1.Substring(n, 1), fonttype1, Brushes.Black, a, yy - 12)
                            a = a + 14
                        End If
                        If r = 6 Then
                            If ss1.Substring(n, 1) = "+" Or ss1.Substring(n, 1) = "-" Then
                                q = a + 5 - 14
                            End If
                        End If
                    Next
                    ' Overline for a root in the numerator. It runs from s to the last "+" or "-"
                    ' position q when one was seen inside the span, and otherwise to the end of
                    ' the numerator, a+5.
                    If r = 6 Then
                        m = a + 5
                        If m > q And q > 0 Then
                            g.DrawLine(pen1b, s, yy - 11, q, yy - 11)
                        Else
                            g.DrawLine(pen1b, s, yy - 11, m, yy - 11)
                        End If
                    End If


                    ' The denominator is offset by p plus o, where o is 2 only when the numerator
                    ' had a root. This keeps the denominator centred under the widened numerator.
                    For n = 0 To ss2.Length - 1
                        If ss2.Substring(n, 1) >= "a" And ss2.Substring(n, 1) <= "z" Then
                            g.DrawString(ss2.Substring(n, 1), fonttype3, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(n, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(n, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 8)
                            fp = True
                            g.DrawLine(pen1b, xx + lt + 15 + p + o + (15 * (n + 1)), 25 + yy - 9, xx + lt + 15 + p + o + (15 * (n + 1)) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(n, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 8)
                            fp = True
                            g.DrawLine(pen1b, xx + lt + 15 + p + o + (15 * (n + 1)), 25 + yy - 9, xx + lt + 15 + p + o + (15 * (n + 1)) + 25, 25 + yy - 9)
                        Else
                            If fp = False Then
                                g.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 12)
                            Else
                                g.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 8)
                            End If
                        End If
                    Next
                    q = ss1.ToString.Length * 14 + 5
                    ' r adds 6 pixels to the bar and to lt when the numerator contains a root,
                    ' which covers the wider √ glyph.
                    g.DrawLine(pen1b, xx + lt + 5, 25 + yy - 12, xx + lt + q + 7 + r, 25 + yy - 12)
                    lt += q + 7 + 5 + r - 5
                    c = c + ss1.ToString.Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + lt, yy)
                ' Equal character and Shift_JIS byte counts mean a narrow character: it advances
                ' 14 pixels and counts 1. A wide character advances 28 pixels and counts 2, except
                ' the degree sign, which advances only 12.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    lt = lt + 14
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        lt = lt + 12
                    Else
                        lt = lt + 28
                    End If
                    c = c + 2
                End If
            End If

            ' Wrap rule. With su = 35, a line breaks once 70 width units are used or the pen
            ' passes 945 pixels.
            If c >= (su * 2) Or lt > (27 * su) Then
                ' A punctuation mark about to start the next line is drawn at the end of the
                ' current line instead. The added space and the Remove drop the current character,
                ' so the Remove below then consumes the punctuation, and the iteration count still
                ' matches.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + lt, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                s = lt
                c = 0
                yy = yy + j
                lt = 0
            End If
            st = st.Remove(0, 1)
        Next
        gys.Dispose() : imgys.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup renderer as gyou2 but drawn on the 300x600 img3 through g3. It has no fp
    ''' markers, and its denominators only tell letters from other characters, with no root markers
    ''' or raised digits. In the shorter-numerator fraction branch it draws no root overline.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim imgys As New Bitmap(50, 100)
        Dim gys As Graphics = Graphics.FromImage(imgys)
        Dim lt, i, j, p, q, a, r, s, m, c, o, n As Integer
        Dim ss1, ss2 As String
        j = 40
        yy = 12 + yy
        lt = 0
        c = 0
        For i = 1 To st.Length
            ' Same letter handling as gyou2: italic fonttype3, with 22 pixels for "m" and "w" and
            ' 15 for other letters.
            If (Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{") Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + lt, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    lt += 22
                Else
                    lt = lt + 15
                End If
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then   '(
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgys, xx + lt + 5, yy - 12, 50, 200)
                lt += 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then   ')
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgys, xx + lt + 3, yy - 12, 50, 200)
                lt += 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then   '{
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgys, xx + lt + 5, yy - 12, 50, 200)
                lt += 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then   '}
                gys.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gys.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgys, xx + lt + 3, yy - 12, 50, 200)
                lt += 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then      ''開平
                ' Delimited root construct with the same consume-and-pad scheme as gyou2. The
                ' closing "&" must exist, or Strings.Left throws.
                st = st.Remove(0, 1)
                st = st & "   "
                a = st.IndexOf("&")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g3.DrawString("√", fonttype1, Brushes.Black, xx + lt + 3, yy)
                g3.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3 + 19, yy)
                lt = lt + ss1.Length * 16 + 24
                c = c + ss1.Length + 1
                g3.DrawLine(pen1b, xx + lt - (ss1.Length * 16), yy + 1, xx + lt, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then      ''開立
                st = st.Remove(0, 1)
                st = st & "   "
                a = st.IndexOf("@")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g3.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3, yy)
                lt = lt + ss1.Length * 16
                c = c + ss1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then      ''無限小数
                st = st.Remove(0, 1)
                st = st & "   "
                a = st.IndexOf("¢")
                ss1 = Strings.Left(st, a)
                ss2 = ""
                For m = 1 To ss1.Length + 2
                    ss2 = ss2 & " "
                Next
                st = st.Remove(0, a)
                st = st & ss2
                g3.DrawString(ss1, fonttype1, Brushes.Black, xx + lt + 3, yy)
                lt = lt + ss1.Length * 16
                c = c + ss1.Length
                g3.DrawArc(pen1b, xx + lt - (ss1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then      ''+-
                g3.DrawString("+", fonttype1, Brushes.Black, xx + lt + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + lt + 3, yy + 8)
                lt = lt + 17
                c = c + 1
            ElseIf Strings.Left(st, 1) = "^" Then     ''2乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + lt + 3, yy)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then     ''2乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + lt + 3, yy - 12)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then     ''3乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + lt + 3, yy - 12)
                lt += 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "#" Then       ''仮分数
                ' Same fraction parsing as gyou2. For "#3/4#", ss1 = "3" and ss2 = "4", and the
                ' closing "#" is removed by the Remove at the end of the pass.
                st = st.Remove(0, 1)
                st = st & "  "
                a = st.IndexOf("/")                   '分子
                ss1 = Strings.Left(st, a)                   '分子
                st = st.Remove(0, a + 1)
                st = st & "                   " & "　  "
                a = st.IndexOf("#")                  '分母
                ss2 = Strings.Left(st, a)                   '分母
                st = st.Remove(0, a)
                st = st & "                    " & "　 "
                lt += 2
                If ss1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + lt, yy)
                    lt += 15
                    c = c + 1
                ElseIf ss2 = "1" Then
                    g3.DrawString(ss1, fonttype1, Brushes.Black, xx + lt, yy)
                    lt += ss1.Length * 15
                    c = c + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    ' The numerator is centred by p = 7 pixels per character of length difference,
                    ' as in gyou2.
                    p = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    a = xx + lt + 5
                    r = 0
                    s = 0
                    m = 0
                    o = 0
                    q = 0
                    For n = 0 To ss1.Length - 1
                        If ss1.Substring(n, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, a + p, yy - 12)
                            s = a + 15 + 5
                            a = a + 15 + 2
                            r = 6
                            o = 2
                        ElseIf ss1.Substring(n, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, a + p, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, a + p, yy - 4)
                            a = a + 14
                        ElseIf ss1.Substring(n, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, a + p + 4, yy - 12)
                            a = a + 10
                        ElseIf ss1.Substring(n, 1) >= "a" And ss1.Substring(n, 1) <= "z" Then
                            g3.DrawString(ss1.Substring(n, 1), fonttype3, Brushes.Black, a + p, yy - 12 - 5 + 2)
                            a = a + 14
                        Else
                            g3.DrawString(ss1.Substring(n, 1), fonttype1, Brushes.Black, a + p, yy - 12)
                            a = a + 14
                        End If
                        If r = 6 Then
                            If ss1.Substring(n, 1) = "+" Or ss1.Substring(n, 1) = "-" Then
                                q = a + 5 - 14
                            End If
                        End If
                    Next
                    ' The denominator sits 23 pixels below at a 15-pixel pitch, with letters in
                    ' italic fonttype3 and all other characters in fonttype1.
                    For n = 0 To ss2.Length - 1
                        If ss2.Substring(n, 1) >= "a" And ss2.Substring(n, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(n, 1), fonttype3, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + (15 * n), 23 + yy - 12)
                        End If
                    Next
                    q = ss2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + lt + 5, 25 + yy - 12, xx + lt + q + 13, 25 + yy - 12)
                    lt += q + 7 + 5
                    c = c + ss2.ToString.Length + 1
                Else
                    p = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    a = xx + lt + 5
                    r = 0
                    s = 0
                    m = 0
                    o = 0
                    q = 0
                    ' Longer numerator: a root sets r and o and records s as the start of its
                    ' overline, while "+" or "-" after it updates q, as in gyou2.
                    For n = 0 To ss1.Length - 1
                        If ss1.Substring(n, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, a, yy - 12)
                            s = a + 15 + 5
                            a = a + 15 + 2
                            r = 6
                            o = 2
                        ElseIf ss1.Substring(n, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, a, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, a, yy - 4)
                            a = a + 14
                        ElseIf ss1.Substring(n, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, a + 4, yy - 12)
                            a = a + 10
                        ElseIf ss1.Substring(n, 1) >= "a" And ss1.Substring(n, 1) <= "z" Then
                            g3.DrawString(ss1.Substring(n, 1), fonttype3, Brushes.Black, a, yy - 12 - 5 + 2)
                            a = a + 14
                        Else
                            g3.DrawString(ss1.Substring(n, 1), fonttype1, Brushes.Black, a, yy - 12)
                            a = a + 14
                        End If
                        If r = 6 Then
                            If ss1.Substring(n, 1) = "+" Or ss1.Substring(n, 1) = "-" Then
                                q = a + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline stops at the last sign position q when that lies inside the
                    ' numerator, and otherwise runs to a+5.
                    If r = 6 Then
                        m = a + 5
                        If m > q And q > 0 Then
                            g3.DrawLine(pen1b, s, yy - 11, q, yy - 11)
                        Else
                            g3.DrawLine(pen1b, s, yy - 11, m, yy - 11)
                        End If
                    End If

                    For n = 0 To ss2.Length - 1
                        If ss2.Substring(n, 1) >= "a" And ss2.Substring(n, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(n, 1), fonttype3, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(n, 1), fonttype1, Brushes.Black, xx + lt + 5 + p + o + (15 * n), 23 + yy - 12)
                        End If
                    Next
                    q = ss1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + lt + 5, 25 + yy - 12, xx + lt + q + 7 + r, 25 + yy - 12)
                    lt += q + 7 + 5 + r - 5
                    c = c + ss1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + lt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    lt = lt + 14
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        lt = lt + 12
                    Else
                        lt = lt + 28
                    End If
                    c = c + 2
                End If
            End If

            ' Same wrap and punctuation rule as gyou2, with a 40-pixel line pitch.
            If c >= (su * 2) Or lt > (27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + lt, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                s = lt
                c = 0
                yy = yy + j
                lt = 0
            End If
            st = st.Remove(0, 1)
        Next
        gys.Dispose() : imgys.Dispose()

    End Sub
    ''' <summary>
    ''' Asks for confirmation before copying. The second argument True keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
                                                                   "",
                                                                   MessageBoxButtons.YesNo,
                                                                   MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)  'コピー  
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
    ''' <summary>
    ''' Builds the worksheet. It chooses fonts, copies the problem data from Form45, paints the page
    ''' white, and then draws a header and up to 30 problems in two columns of 15.
    ''' </summary>
    Private Sub Form46_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim t As String
        Dim k As String
        ' RadioButton1 selects the bold set (fntb, fnttb, fntccb), and otherwise the regular set
        ' is used. This must happen before any gyou2 call.
        If Form45.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
        End If
        ' Only indices 1..100 are copied. Index 0 stays Nothing, and mondai slots above 100 are
        ' left unset.
        For i = 1 To 100
            monkota(i) = Form45.monkota(i)
            monkotas(i) = Form45.monkotas(i)
            mondai(i) = Form45.mondai(i)
            za(i) = Form45.za(i)
        Next i
        ' A new Bitmap starts fully transparent, so the page is filled white to give printing and
        ' the clipboard a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        t = "　次の式を計算しなさい。"
        k = "問"
        ' The header is wrapped at su = 20, so it breaks after 40 width units or 540 pixels.
        gyou2(0, 0, k & t, 20)
        ' Row pitch is 121 pixels: problem i sits at y = 121*i-40, so row 1 is at 81 and row 15 at
        ' 1775. Problems 16-30 reuse these rows in the right column at x = 686.
        For i = 1 To 30
            ' Empty za(i) and za(i+30) mean a plain one-line problem from mondai(i), wrapped at su
            ' = 35.
            If za(i) = "" And za(i + 30) = "" Then
                If i <= 15 Then
                    ' Two-digit labels such as "(10)" start 14 pixels further left, at x = 36
                    ' instead of 50, to make room for the extra digit.
                    If i > 9 Then
                        gyou2(36, 121 * i - 40, "(" + i.ToString + ") " + mondai(i), 35)
                    Else
                        gyou2(50, 121 * i - 40, "(" + i.ToString + ") " + mondai(i), 35)
                    End If
                Else
                    gyou2(686, 121 * (i - 15) - 40, "(" + i.ToString + ") " + mondai(i), 35)
                End If


            Else
                If i <= 15 Then
                    If i > 9 Then
                        gyou2(36, 121 * i - 40, "(" + i.ToString + ") ", 25)
                    Else
                        gyou2(50, 121 * i - 40, "(" + i.ToString + ") ", 25)
                    End If
                    gyou2(156, 121 * i - 40, mondai(i + 30), 25)
                    gyou2(156, 121 * i - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 120, 121 * i + 25, 280, 121 * i + 25)
                    gyou2(120, 121 * i - 40 + 25, za(i), 25)
                    gyou2(406, 121 * i - 40, mondai(i + 30), 25)
                    gyou2(406, 121 * i - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 370, 121 * i + 25, 530, 121 * i + 25)
                    gyou2(370, 121 * i - 40 + 25, za(i + 30), 25)

                Else
                    ' Right column version of the two-half layout: every x is 650 more than in the
                    ' left column, and rows use i-15.
                    gyou2(686, 121 * (i - 15) - 40, "(" + i.ToString + ") ", 35)
                    gyou2(806, 121 * (i - 15) - 40, mondai(i + 30), 25)
                    gyou2(806, 121 * (i - 15) - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 770, 121 * (i - 15) + 25, 930, 121 * (i - 15) + 25)
                    gyou2(770, 121 * (i - 15) - 40 + 25, za(i), 25)
                    gyou2(1056, 121 * (i - 15) - 40, mondai(i + 30), 25)
                    gyou2(1056, 121 * (i - 15) - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 1020, 121 * (i - 15) + 25, 1180, 121 * (i - 15) + 25)
                    gyou2(1020, 121 * (i - 15) - 40 + 25, za(i + 30), 25)
                End If

            End If
        Next
        ' Vertical divider between the two columns at x = 650, running from y = 50 to y = 1910.
        g.DrawLine(pen1b, 650, 50, 650, 1910)
        ' The PictureBox shows the worksheet bitmap that g draws into, and printing and clipboard
        ' copy both take their image from here.
        PictureBox1.Image = img

    End Sub

End Class
