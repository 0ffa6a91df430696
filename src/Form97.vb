' Builds a worksheet page of up to 30 numbered problems on a large off-screen bitmap, shows a
' scaled-down copy in PictureBox1, and lets the user print the full-size page or copy the shown
' image to the clipboard. On load the form copies problem and answer strings from Form95, then
' uses that form's radio button and 30 combo boxes to pick a font set and a heading sentence. It
' lays the problems out in two columns through gyou2. gyou2 and its sibling gyou23 read a
' marked-up string one character at a time, turning marker characters into stacked fractions, root
' signs, small digits, plus-minus signs and stretched brackets, while tracking a pen offset and
' wrapping lines. The shared fonttype fields must be assigned before either typesetter runs, and
' the page bitmap must be finished before printing, because the print handler only copies it.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Runtime.InteropServices
Imports System
Imports System.Drawing.Text

Public Class Form97
    Inherits System.Windows.Forms.Form
    Private memoryImage As Bitmap
    ''' <summary>
    ''' The on-screen copy of the page. At the end of Form97_Load the page bitmap is scaled down
    ''' into it, and it becomes PictureBox1's image, so the clipboard copy takes this reduced
    ''' version rather than the full page.
    ''' </summary>
    Public canvas As New Bitmap(610, 908)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The full-size page. Every gyou2 and gkakko call draws here through g, and printing stretches
    ''' this bitmap rather than canvas, so printed output keeps the higher resolution. 1300x1935
    ''' scales to the 610x908 canvas by about 0.469 on both axes, so the on-screen copy keeps the
    ''' same proportions.
    ''' </summary>
    Dim img As New Bitmap(1300, 1935)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Separate drawing surface for gyou23 and kakko, reached through g3. Nothing drawn here
    ''' reaches the page bitmap, the picture box or the printer through the code in this class.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font sets. Form97_Load copies fnt, fntt and fntcc (regular) or fntb, fnttb and fntccb (bold)
    ''' into fonttype1..3, and only those three reach the typesetters. fntc is the glyph source for
    ''' the stretched braces drawn by kakko and gkakko.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, arc and the column divider on the page.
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
    ''' These three arrays hold indices 0..100, but Form97_Load fills only 1..100, so index 0 stays
    ''' Nothing. The layout reads indices 1..30 of monkotas and mondai.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    ''' <summary>
    ''' Sized 0..121 but filled only from 1 to 100, like the arrays above.
    ''' </summary>
    Public mondai(121) As String
    ''' <summary>
    ''' Set from outside this class before the form loads. A value of 10 makes Form97_Load redraw
    ''' each problem with its answer on the same line instead of on the line below.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 is the body font and the source of the large glyphs, fonttype2 the small font used
    ''' for the raised and lowered digits, and fonttype3 the font for letters. All three are Nothing
    ''' until Form97_Load assigns them, and DrawString throws on a null font, so gyou2 and gyou23
    ''' must not run before that assignment.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Public za(100) As String

    ''' <summary>
    ''' Returns the number of bytes the string takes in Shift_JIS. ASCII characters take 1 byte and
    ''' full-width characters take 2. gyou2 and gyou23 compare this with the character count to tell
    ''' half-width from full-width. "A" gives 1 = 1, so it is half-width. A full-width character
    ''' gives 1 against 2, so it is full-width and uses a double-width cell.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Dim iRet As Integer
        iRet = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
        '↑の"Shift_JIS"は"shift_jis"でも良い（大文字小文字は区別されない）
        Return iRet
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than iLength.
    ''' ("12345", 2) gives "45" and ("ab", 5) gives "ab". A negative iLength passes the length test,
    ''' but then the start index lies past the end and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                           ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. ("12345", 2)
    ''' gives "12" and ("ab", 5) gives "ab". A negative iLength reaches Substring and throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String,
                          ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then

            Return stTarget.Substring(0, iLength)

        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' The printer dialog and the page setup dialog share one PrintDocument, so the chosen printer
    ''' and the chosen margins both end up on pd. The printer dialog comes first, and cancelling
    ''' either dialog skips printing. The margins are set before the page setup dialog opens, so 150
    ''' hundredths of an inch (1.5 inches per side) appear as its defaults.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument()

        '印刷イベントのハンドラを追加
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

        '印刷ダイアログを作成
        Dim pdialog As New PrintDialog()
        'PrintDialogにPrintDocumentを関連付ける
        pdialog.Document = pd
        'ページ設定ダイアログを作成
        Dim sdialog As New PageSetupDialog()
        'PageSetupDialogにPrintDocumentを関連付ける
        sdialog.Document = pd
        '余白の初期値を変更
        sdialog.PageSettings.Margins.Top = 150
        sdialog.PageSettings.Margins.Bottom = 150
        sdialog.PageSettings.Margins.Right = 150
        sdialog.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If pdialog.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する
            If sdialog.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prints the full-size page bitmap as one page. DrawImage with a Rectangle scales width and
    ''' height independently, so the page fills the printable area inside the margins, and its
    ''' proportions follow that area rather than the 1300x1935 bitmap.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        '印刷位置を決定する
        '(e.MarginBounds：余白を判断した印刷可能範囲を示すRectangle)
        Dim rectf As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(img, rectf)
        'すべて印刷した場合は、e.HasMorePagesプロパティをFalseに設定する
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a tall "{" onto the img3 surface. The glyph is rendered from fntc into a 30x60 scratch
    ''' bitmap on white, then copied at width 30 and height bai, so bai sets how far the brace
    ''' stretches. The -10 and -13 offsets move the glyph's top-left away from (xx, yy), and the
    ''' copied white background covers whatever lies under that box. The scratch bitmap is created
    ''' and disposed on every call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose() : img5.Dispose()

    End Sub
    ''' <summary>
    ''' The same stretched "{" as kakko, drawn on the page bitmap through g, so it appears on screen
    ''' and in print.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose() : img5.Dispose()

    End Sub
    ''' <summary>
    ''' Typesets st on the page bitmap starting at (xx, yy). Each pass looks only at the first
    ''' character of st, draws it, advances b (pixel offset in the current line) and c (width in
    ''' half-width units), and then removes that character at the bottom of the loop. Markers that
    ''' enclose a run remove the run themselves and pad st with spaces, so the later passes still
    ''' find characters. su is the line capacity in full-width characters: a line wraps once c
    ''' reaches 2*su or b passes 27*su.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' b is the pen offset in pixels from xx and c the used width in half-width units. d is the
        ' 40-pixel line pitch, e a scratch index into st, and f the shift that centres the shorter
        ' part of a fraction.
        Dim b, c, d, e, f As Integer
        Dim pstr, qstr, rstr, sstr As String
        Dim g10 As Integer
        Dim wd As Integer
        Dim k10, g1, nl, x2 As Integer
        ' Scratch surface for the stretched brackets and root sign. A glyph is drawn into it on a
        ' white background and then copied at 50x200 (or 50x180), which doubles its height so it
        ' spans both the numerator and denominator rows of a fraction.
        Dim img15 As New Bitmap(50, 100)
        Dim g15 As Graphics = Graphics.FromImage(img15)

        ' While m1 is True, plain denominator characters sit 4 pixels lower. Þ sets it and Ý
        ' clears it, and a ß or á in a denominator also sets it. It is never reset between
        ' fractions, so it stays in force until a Ý appears.
        Dim m1 As Boolean = False
        ' Set by the ¶ marker together with k1, the x where its overline begins. It is consumed
        ' after the next fraction, which draws the overline over that fraction. Unassigned, it
        ' starts as False.
        Dim ml As Boolean
        Dim x1, y1, xl As Integer
        Dim k1 As Integer = 0
        d = 40
        ' Moves the text baseline 12 pixels down, so fraction numerators, drawn at yy - 12, land
        ' on the caller's y while ordinary text sits 12 pixels lower.
        yy = 12 + yy
        b = 0
        c = 0
        ' Fixed to the original length, so the number of passes does not follow the later growth
        ' or shrinkage of st. "ab" gets exactly two passes even if a marker pads the string.
        Dim stLen As Integer = st.Length
        For i = 1 To stLen
            ' Þ and Ý draw nothing and leave b and c unchanged; they only switch the
            ' lowered-denominator flag.
            If Strings.Left(st, 1) = "Þ" Then
                m1 = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    m1 = False
                Else
                    ' A first character at or after "a" whose leading i characters also sort
                    ' before "{" is set as a letter in fonttype3, 4 pixels above the text line (yy
                    ' - 6 + 2). "m" and "w" take 22 pixels, other letters 15, and each counts as
                    ' one half-width unit.
                    If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, i) < "{") Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + b, (yy - 6) + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            b = b + 22
                        Else
                            b = b + 15
                        End If
                        c = c + 1
                    Else

                        ' "~" and "¡" each draw one small digit from fonttype2 on the text line
                        ' and take 12 pixels and one unit.
                        If Strings.Left(st, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + b + 3, yy)
                            b = b + 12
                            c = c + 1
                        Else

                            If Strings.Left(st, 1) = "¡" Then
                                g.DrawString("4", fonttype2, Brushes.Black, xx + b + 3, yy)
                                b = b + 12
                                c = c + 1
                            Else
                                ' Í, Ì, Ú and Ù draw a stretched "(", ")", "{" or "}". The glyph
                                ' is drawn at x -7 or -4 inside the scratch bitmap to trim its
                                ' side spacing, then copied at double height from 12 pixels above
                                ' the baseline, so it covers a fraction's numerator and
                                ' denominator rows. Opening brackets advance 11 pixels and closing
                                ' ones 12 (14 - 5 + 3).
                                If Strings.Left(st, 1) = "Í" Then
                                    g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g15.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                    g.DrawImage(img15, xx + b + 5, yy - 12, 50, 200)
                                    b = b + 11
                                    c = c + 1
                                Else

                                    If Strings.Left(st, 1) = "Ì" Then
                                        g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g15.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                        g.DrawImage(img15, xx + b + 3, yy - 12, 50, 200)
                                        b = b + 14 - 5 + 3
                                        c = c + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ú" Then
                                            g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g15.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                            g.DrawImage(img15, xx + b + 5, yy - 12, 50, 200)
                                            b = b + 11
                                            c = c + 1
                                        Else

                                            If Strings.Left(st, 1) = "Ù" Then
                                                g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g15.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                g.DrawImage(img15, xx + b + 3, yy - 12, 50, 200)
                                                b = b + 14 - 5 + 3
                                                c = c + 1

                                            Else
                                                ' "&run&" draws a root sign followed by the run,
                                                ' with a line over the run. For "&3&x": after the
                                                ' first Remove, st is "3&x   "; e = 1 and rstr =
                                                ' "3"; st becomes "&x   " plus three spaces, and the
                                                ' leading "&" is removed at the loop bottom. b grows
                                                ' by 1*16 + 24 = 40, and the line spans the last 16
                                                ' pixels. Without a closing "&", IndexOf gives -1
                                                ' and Strings.Left throws.
                                                If Strings.Left(st, 1) = "&" Then
                                                    st = st.Remove(0, 1) & "   "
                                                    e = st.IndexOf("&")
                                                    rstr = Strings.Left(st, e)
                                                    sstr = ""
                                                    ' Padding of the run's length plus 2 spaces replaces
                                                    ' the characters this branch consumed, so the fixed
                                                    ' number of passes does not run past the end of st.
                                                    ' Those spaces are later drawn as blanks and still
                                                    ' advance b and c.
                                                    For j As Integer = 1 To rstr.Length + 2
                                                        sstr = sstr & " "
                                                    Next
                                                    st = st.Remove(0, e) & sstr

                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + b + 3, yy)
                                                    g.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3 + 19, yy)
                                                    b = b + rstr.Length * 16 + 24
                                                    c = c + rstr.Length + 1
                                                    g.DrawLine(pen1b, xx + b - rstr.Length * 16, yy + 1, xx + b, yy + 1)
                                                Else
                                                    ' "@run@" draws the run as plain text at 16 pixels
                                                    ' and one unit per character. The wrap test runs
                                                    ' only after the whole token, so a run is never
                                                    ' split across lines. A missing closing "@" makes
                                                    ' Strings.Left throw, as with "&".
                                                    If Strings.Left(st, 1) = "@" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        e = st.IndexOf("@")
                                                        rstr = Strings.Left(st, e)
                                                        sstr = ""
                                                        For j As Integer = 1 To rstr.Length + 2
                                                            sstr = sstr & " "
                                                        Next
                                                        st = st.Remove(0, e) & sstr

                                                        g.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3, yy)
                                                        b = b + rstr.Length * 16
                                                        c = c + rstr.Length

                                                    Else
                                                        ' "¢run¢" draws the run and then a 24x10 arc above
                                                        ' it. In GDI+ angles run clockwise from the x-axis,
                                                        ' so the sweep of 170 degrees from 185 covers the
                                                        ' upper half of the ellipse. The arc's left edge is
                                                        ' the run's centre minus 8: for "¢AB¢", b grows by
                                                        ' 32 and the arc starts at xx + b - 16 - 8.
                                                        If Strings.Left(st, 1) = "¢" Then
                                                            st = st.Remove(0, 1) & "   "
                                                            e = st.IndexOf("¢")
                                                            rstr = Strings.Left(st, e)
                                                            sstr = ""
                                                            For j As Integer = 1 To rstr.Length + 2
                                                                sstr = sstr & " "
                                                            Next
                                                            st = st.Remove(0, e) & sstr

                                                            g.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3, yy)
                                                            b = b + rstr.Length * 16
                                                            c = c + rstr.Length
                                                            g.DrawArc(pen1b, xx + b - rstr.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                                                        Else

                                                            ' Æ stacks "+" over "-" 10 pixels apart in one
                                                            ' 17-pixel cell, which counts as one unit.
                                                            If Strings.Left(st, 1) = "Æ" Then
                                                                g.DrawString("+", fonttype1, Brushes.Black, xx + b + 3, yy - 2)
                                                                g.DrawString("-", fonttype1, Brushes.Black, xx + b + 3, yy + 8)
                                                                b = b + 17
                                                                c = c + 1
                                                            Else

                                                                ' ^ draws a small "2" on the text line. Ò and Ó draw
                                                                ' a small "2" or "3" 12 pixels higher. Each takes 12
                                                                ' pixels and one unit.
                                                                If Strings.Left(st, 1) = "^" Then
                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + b + 3, yy)
                                                                    b = b + 12
                                                                    c = c + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "Ò" Then
                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + b + 3, yy - 12)
                                                                        b = b + 12
                                                                        c = c + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ó" Then
                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + b + 3, yy - 12)
                                                                            b = b + 12
                                                                            c = c + 1
                                                                        Else
                                                                            ' ¶ draws a root sign stretched to 50x180, then
                                                                            ' paints an 8x12 white box over part of its top. It
                                                                            ' sets ml and records in k1 the x after the sign, so
                                                                            ' the fraction that follows receives a line over it
                                                                            ' from there to its end.
                                                                            If Strings.Left(st, 1) = "¶" Then
                                                                                g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                                g15.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                                                                                g.DrawImage(img15, xx + b + 5, yy - 12, 50, 180)
                                                                                g.FillRectangle(Brushes.White, xx + b + 17, yy - 12, 8, 12)
                                                                                b = b + 13
                                                                                c = c + 1
                                                                                ml = True
                                                                                k1 = xx + b + 3
                                                                            Else
                                                                                ' "#p/q#" is a fraction. For "#1/2#+": after
                                                                                ' removing "#" and padding, st is "1/2#+  "; e = 1
                                                                                ' and pstr = "1"; st becomes "2#+" plus padding; e =
                                                                                ' 1 and qstr = "2"; st then starts at "#", which the
                                                                                ' loop bottom removes. A missing "/" or closing "#"
                                                                                ' makes IndexOf return -1 and Strings.Left throw.
                                                                                If Strings.Left(st, 1) = "#" Then

                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    e = st.IndexOf("/")
                                                                                    pstr = Strings.Left(st, e)
                                                                                    ' The padding includes a full-width space. When
                                                                                    ' later passes reach it, it is drawn as a
                                                                                    ' double-width blank, adding 28 pixels and 2 units,
                                                                                    ' so it can force a wrap.
                                                                                    st = st.Remove(0, e + 1) & "                   　  "
                                                                                    e = st.IndexOf("#")
                                                                                    qstr = Strings.Left(st, e)
                                                                                    st = st.Remove(0, e) & "                    　 "
                                                                                    ' A 2-pixel gap before every fraction, including the
                                                                                    ' plain "0" and whole-number cases below.
                                                                                    b = b + 2
                                                                                    ' A numerator of exactly "0" prints as a plain "0",
                                                                                    ' and the denominator is not drawn.
                                                                                    If pstr = "0" Then

                                                                                        g.DrawString("0", fonttype1, Brushes.Black, xx + b, yy)
                                                                                        b = b + 15
                                                                                        c = c + 1

                                                                                    Else
                                                                                        '分数　になる文字列の場合

                                                                                        If qstr = "1" Then
                                                                                            '結果が１の場合
                                                                                            g.DrawString(pstr, fonttype1, Brushes.Black, xx + b, yy)
                                                                                            ' A denominator of "1" prints the numerator alone on
                                                                                            ' the text line at 15 pixels per character, with no
                                                                                            ' bar.
                                                                                            b = b + pstr.Length * 15
                                                                                            c = c + pstr.ToString.Length
                                                                                        Else
                                                                                            ' When the numerator has fewer characters, it is
                                                                                            ' shifted right by half the width difference, at 14
                                                                                            ' pixels per character, to centre it over the
                                                                                            ' denominator. "1" over "12" gives f = (2 - 1) * 7 =
                                                                                            ' 7.
                                                                                            If pstr.ToString.Length < qstr.ToString.Length Then
                                                                                                f = (qstr.ToString.Length - pstr.ToString.Length) * 7
                                                                                                g10 = xx + b + 5
                                                                                                k10 = 0
                                                                                                xl = 0
                                                                                                g1 = 0
                                                                                                x2 = 0
                                                                                                nl = 0
                                                                                                ' g10 is the running x of the numerator. A root sign
                                                                                                ' records x1, where the part under the root starts,
                                                                                                ' and y1, the number of characters from the sign to
                                                                                                ' the end of pstr. k10 = 6 marks that a root was
                                                                                                ' seen.
                                                                                                For m = 0 To pstr.Length - 1
                                                                                                    If pstr.Substring(m, 1) = "√" Then

                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, g10 + f, yy - 12)
                                                                                                        xl = g10 + 15 + 5
                                                                                                        g10 = g10 + 15 + 2
                                                                                                        k10 = 6
                                                                                                        x2 = 2
                                                                                                        x1 = g10
                                                                                                        y1 = pstr.Length - pstr.IndexOf("√")
                                                                                                    Else
                                                                                                        If pstr.Substring(m, 1) = "Æ" Then

                                                                                                            g.DrawString("+", fonttype1, Brushes.Black, g10 + f, yy - 14)
                                                                                                            g.DrawString("-", fonttype1, Brushes.Black, g10 + f, yy - 4)
                                                                                                            g10 = g10 + 14
                                                                                                        Else
                                                                                                            If pstr.Substring(m, 1) = "^" Then

                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, g10 + f + 4, yy - 12)
                                                                                                                g10 = g10 + 10
                                                                                                            Else
                                                                                                                If pstr.Substring(m, 1) >= "a" And pstr.Substring(m, 1) <= "z" Then

                                                                                                                    g.DrawString(pstr.Substring(m, 1), fonttype3, Brushes.Black, g10 + f, (yy - 12 - 5) + 2)
                                                                                                                Else
                                                                                                                    g.DrawString(pstr.Substring(m, 1), fonttype1, Brushes.Black, g10 + f, yy - 12)
                                                                                                                End If
                                                                                                                g10 = g10 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If k10 = 6 Then

                                                                                                        If pstr.Substring(m, 1) = "+" Or pstr.Substring(m, 1) = "-" Then
                                                                                                            nl = g10 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The line under a numerator root runs from the
                                                                                                ' root's start for 15 pixels per character from the
                                                                                                ' sign onward, minus 7, at yy - 11. For pstr "√3",
                                                                                                ' y1 = 2, so the line is 23 pixels long.
                                                                                                If pstr.IndexOf("√") >= 0 Then

                                                                                                    g.DrawLine(pen1b, x1 + f, yy - 11, x1 + f + 15 * y1 - 7, yy - 11)
                                                                                                End If
                                                                                                '↑√内の分子分母で関数がある場合      
                                                                                                For m = 0 To qstr.Length - 1
                                                                                                    ' The denominator sits 23 pixels below the numerator
                                                                                                    ' at a fixed 15-pixel pitch from xx + b + 5. Letters
                                                                                                    ' use fonttype3 and are raised 3 pixels within that
                                                                                                    ' row.
                                                                                                    If qstr.Substring(m, 1) >= "a" And qstr.Substring(m, 1) <= "z" Then

                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype3, Brushes.Black, xx + b + 5 + 15 * m, (23 + yy - 12 - 5) + 2)
                                                                                                    Else
                                                                                                        If qstr.Substring(m, 1) = "^" Then

                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + b + 5 + 15 * m, (23 + yy - 12) + 2)
                                                                                                        Else
                                                                                                            ' ß and á put a root sign in the denominator with a
                                                                                                            ' line starting one cell later: 10 pixels long for ß
                                                                                                            ' and 25 for á. They also set m1, so the rest of
                                                                                                            ' this denominator, and later ones until a Ý, drop 4
                                                                                                            ' pixels to sit under the sign.
                                                                                                            If qstr.Substring(m, 1) = "ß" Then
                                                                                                                '上付きの√を入力した場合
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 8)
                                                                                                                m1 = True
                                                                                                                g.DrawLine(pen1b, xx + b + 15 + 15 * (m + 1), 25 + yy - 9, xx + b + 15 + 15 * (m + 1) + 10, 25 + yy - 9)
                                                                                                            Else
                                                                                                                If qstr.Substring(m, 1) = "á" Then
                                                                                                                    '上付きの√を入力した場合
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 8)
                                                                                                                    m1 = True
                                                                                                                    g.DrawLine(pen1b, xx + b + 15 + 15 * (m + 1), 25 + yy - 9, xx + b + 15 + 15 * (m + 1) + 25, 25 + yy - 9)
                                                                                                                Else
                                                                                                                    If m1 = False Then
                                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 12)
                                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 12)
                                                                                                                    Else
                                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 8)
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' When the denominator is longer, the bar width
                                                                                                ' comes from it: 13 pixels per character plus 5. The
                                                                                                ' bar is drawn at yy + 13, between the two rows. For
                                                                                                ' "12", wd = 31, the bar runs from xx + b + 5 to xx
                                                                                                ' + b + 44, and b advances 43. c counts the
                                                                                                ' denominator's length plus one.
                                                                                                wd = qstr.ToString.Length * 13 + 5
                                                                                                g.DrawLine(pen1b, xx + b + 5, 25 + yy - 12, xx + b + wd + 13, 25 + yy - 12)
                                                                                                b = b + wd + 7 + 5
                                                                                                c = c + qstr.ToString.Length + 1
                                                                                            Else
                                                                                                ' When the numerator is as long or longer, the
                                                                                                ' numerator stays unshifted and the denominator
                                                                                                ' moves right by f. It moves a further x2 = 2 pixels
                                                                                                ' when the numerator contains a root.
                                                                                                f = (pstr.ToString.Length - qstr.ToString.Length) * 7
                                                                                                g10 = xx + b + 5
                                                                                                k10 = 0
                                                                                                xl = 0
                                                                                                g1 = 0
                                                                                                x2 = 0
                                                                                                nl = 0
                                                                                                For m = 0 To pstr.Length - 1
                                                                                                    If pstr.Substring(m, 1) = "√" Then

                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, g10, yy - 12)
                                                                                                        xl = g10 + 15 + 5
                                                                                                        g10 = g10 + 15 + 2
                                                                                                        k10 = 6
                                                                                                        x2 = 2
                                                                                                    Else
                                                                                                        If pstr.Substring(m, 1) = "Æ" Then

                                                                                                            g.DrawString("+", fonttype1, Brushes.Black, g10, yy - 14)
                                                                                                            g.DrawString("-", fonttype1, Brushes.Black, g10, yy - 4)
                                                                                                            g10 = g10 + 14
                                                                                                        Else
                                                                                                            If pstr.Substring(m, 1) = "^" Then

                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, g10 + 4, yy - 12)
                                                                                                                g10 = g10 + 10
                                                                                                            Else
                                                                                                                If pstr.Substring(m, 1) >= "a" And pstr.Substring(m, 1) <= "z" Then

                                                                                                                    g.DrawString(pstr.Substring(m, 1), fonttype3, Brushes.Black, g10, yy - 12 - 5 + 2)
                                                                                                                Else

                                                                                                                    g.DrawString(pstr.Substring(m, 1), fonttype1, Brushes.Black, g10, yy - 12)
                                                                                                                End If
                                                                                                                g10 = g10 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If k10 = 6 Then

                                                                                                        If pstr.Substring(m, 1) = "+" Or pstr.Substring(m, 1) = "-" Then
                                                                                                            nl = g10 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The line under a numerator root ends at g1, the
                                                                                                ' numerator's end plus 5. It stops earlier at nl
                                                                                                ' when a "+" or "-" follows the root. For "√2+1"
                                                                                                ' starting at S, the line begins at S+20; the "+"
                                                                                                ' sets nl = S+36 and g1 = S+64, so the line covers
                                                                                                ' only S+20 to S+36, above the "2".
                                                                                                If k10 = 6 Then
                                                                                                    g1 = g10 + 5
                                                                                                    If g1 > nl And nl > 0 Then

                                                                                                        g.DrawLine(pen1b, xl, yy - 11, nl, yy - 11)
                                                                                                    Else

                                                                                                        g.DrawLine(pen1b, xl, yy - 11, g1, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                '↑√内の分子分母で関数がある場合
                                                                                                For m = 0 To qstr.Length - 1
                                                                                                    If qstr.Substring(m, 1) >= "a" And qstr.Substring(m, 1) <= "z" Then

                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype3, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, (23 + yy - 12 - 5) + 2)
                                                                                                    Else
                                                                                                        If qstr.Substring(m, 1) = "^" Then

                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, (23 + yy - 12) + 2)
                                                                                                        Else
                                                                                                            If qstr.Substring(m, 1) = "ß" Then
                                                                                                                '上付きの√を入力した場合
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, 23 + yy - 8)
                                                                                                                m1 = True
                                                                                                                g.DrawLine(pen1b, xx + b + 15 + f + x2 + 15 * (m + 1), 25 + yy - 9, xx + b + 15 + f + x2 + 15 * (m + 1) + 10, 25 + yy - 9)
                                                                                                            Else
                                                                                                                If qstr.Substring(m, 1) = "á" Then
                                                                                                                    '上付きの√を入力した場合
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, 23 + yy - 8)
                                                                                                                    m1 = True
                                                                                                                    g.DrawLine(pen1b, xx + b + 15 + f + x2 + 15 * (m + 1), 25 + yy - 9, xx + b + 15 + f + x2 + 15 * (m + 1) + 25, 25 + yy - 9)
                                                                                                                Else

                                                                                                                    If m1 = False Then
                                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, 23 + yy - 12)
                                                                                                                    Else
                                                                                                                        g.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + f + x2 + 15 * m, 23 + yy - 8)
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The bar width comes from the numerator: 14 pixels
                                                                                                ' per character plus 5, plus k10 (6 when a root was
                                                                                                ' drawn) so the bar also spans the root sign. b
                                                                                                ' advances by wd + 7 + k10.
                                                                                                wd = pstr.ToString.Length * 14 + 5
                                                                                                g.DrawLine(pen1b, xx + b + 5, 25 + yy - 12, xx + b + wd + 7 + k10, 25 + yy - 12)
                                                                                                b = b + wd + 7 + 5 + k10 - 5
                                                                                                c = c + pstr.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    ' Completes a pending ¶ root: the line runs at yy -
                                                                                    ' 12 from k1 to the current end of the fraction. The
                                                                                    ' flag is only checked here, after a "#" fraction,
                                                                                    ' so a ¶ with no fraction after it draws no line.
                                                                                    If ml = True Then
                                                                                        g.DrawLine(pen1b, k1, yy - 12, b + xx, yy - 12)
                                                                                        ml = False
                                                                                    End If
                                                                                Else

                                                                                    ' Any other character is drawn in the body font. A
                                                                                    ' half-width character takes 14 pixels and one unit,
                                                                                    ' and a full-width one takes 28 pixels and two
                                                                                    ' units. "°" is full-width in Shift_JIS, so it
                                                                                    ' counts two units but takes only 12 pixels.
                                                                                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + b, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        b = b + 14
                                                                                        c = c + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            b = b + 12
                                                                                        Else
                                                                                            b = b + 14 + 14
                                                                                        End If
                                                                                        c = c + 2
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wrap test, run after each token. With su = 35 a line breaks once c reaches 70 or b
            ' exceeds 945 pixels. With the heading's su = 50 the limits are 100 units or 1350
            ' pixels, which is wider than the 1300-pixel page.
            If c >= (su * 2) Or b > 27 * (su) Then

                ' If the next character is a full-width or half-width period or comma, it is drawn
                ' at the end of the finished line so the new line does not start with it.
                ' Appending one space and removing one character here, then removing another at
                ' the loop bottom, skips it while keeping st long enough for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + b, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                f = b

                c = 0
                ' The next line starts 40 pixels lower, with the pen back at xx and the unit count
                ' cleared.
                yy = yy + d
                b = 0
            End If
            ' Every branch relies on this Remove to drop the character it drew, or the closing
            ' marker it left at the front of st.
            st = st.Remove(0, 1)

        Next
        ' The scratch bitmap is created on every call and released here.
        g15.Dispose() : img15.Dispose()

    End Sub
    ''' <summary>
    ''' Same reading, measuring and wrapping rules as gyou2, but it draws on img3 through g3 and
    ''' knows a smaller marker set. It has no Þ, Ý or ¶ handling, and its denominators treat only
    ''' letters specially, so ^, ß and á there print as plain characters. When the numerator is
    ''' shorter, it draws no line under a root. The widths, unit counts and padding behave exactly
    ''' as in gyou2.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim b, c, d, e, f As Integer
        Dim pstr, qstr, rstr, sstr As String
        Dim g10 As Integer
        Dim wd As Integer
        ' These play the same roles as k10, xl, g1, x2 and nl in gyou2: root seen, start of the
        ' line under the root, its end, the denominator shift, and the stop before a following "+"
        ' or "-".
        Dim k11, l11, g11, x11, n11 As Integer
        Dim img15 As New Bitmap(50, 100)
        Dim g15 As Graphics = Graphics.FromImage(img15)
        d = 40
        yy = 12 + yy
        b = 0
        c = 0
        ' The bound is evaluated once on entry, so, as in gyou2, the pass count is the original
        ' length of st.
        For i = 1 To st.Length
            If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, i) < "{") Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + b, (yy - 6) + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    b = b + 22
                Else
                    b = b + 15
                End If
                c = c + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + b + 3, yy)
                    b = b + 12
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "¡" Then
                        g3.DrawString("4", fonttype2, Brushes.Black, xx + b + 3, yy)
                        b = b + 12
                        c = c + 1
                    Else
                        If Strings.Left(st, 1) = "Í" Then
                            g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g15.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            g3.DrawImage(img15, xx + b + 5, yy - 12, 50, 200)
                            b = b + 11
                            c = c + 1
                        Else
                            If Strings.Left(st, 1) = "Ì" Then
                                g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                g15.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                g3.DrawImage(img15, xx + b + 3, yy - 12, 50, 200)
                                b = b + 14 - 5 + 3
                                c = c + 1
                            Else
                                If Strings.Left(st, 1) = "Ú" Then
                                    g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g15.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                    g3.DrawImage(img15, xx + b + 5, yy - 12, 50, 200)
                                    b = b + 11
                                    c = c + 1
                                Else
                                    If Strings.Left(st, 1) = "Ù" Then
                                        g15.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g15.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                        g3.DrawImage(img15, xx + b + 3, yy - 12, 50, 200)
                                        b = b + 14 - 5 + 3
                                        c = c + 1
                                    Else

                                        If Strings.Left(st, 1) = "&" Then
                                            st = st.Remove(0, 1) & "   "
                                            e = st.IndexOf("&")
                                            rstr = Strings.Left(st, e)
                                            sstr = ""
                                            For j As Integer = 1 To rstr.Length + 2
                                                sstr = sstr & " "
                                            Next
                                            st = st.Remove(0, e) & sstr

                                            g3.DrawString("√", fonttype1, Brushes.Black, xx + b + 3, yy)
                                            g3.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3 + 19, yy)
                                            b = b + rstr.Length * 16 + 24
                                            c = c + rstr.Length + 1
                                            g3.DrawLine(pen1b, xx + b - rstr.Length * 16, yy + 1, xx + b, yy + 1)
                                        Else
                                            If Strings.Left(st, 1) = "@" Then
                                                st = st.Remove(0, 1) & "   "
                                                e = st.IndexOf("@")
                                                rstr = Strings.Left(st, e)
                                                sstr = ""
                                                For j As Integer = 1 To rstr.Length + 2
                                                    sstr = sstr & " "
                                                Next
                                                st = st.Remove(0, e) & sstr


                                                g3.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3, yy)
                                                b = b + rstr.Length * 16
                                                c = c + rstr.Length
                                            Else
                                                If Strings.Left(st, 1) = "¢" Then
                                                    st = st.Remove(0, 1) & "   "
                                                    e = st.IndexOf("¢")
                                                    rstr = Strings.Left(st, e)
                                                    sstr = ""
                                                    For j As Integer = 1 To rstr.Length + 2
                                                        sstr = sstr & " "
                                                    Next
                                                    st = st.Remove(0, e) & sstr


                                                    g3.DrawString(rstr, fonttype1, Brushes.Black, xx + b + 3, yy)
                                                    b = b + rstr.Length * 16
                                                    c = c + rstr.Length
                                                    g3.DrawArc(pen1b, xx + b - rstr.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                Else
                                                    If Strings.Left(st, 1) = "Æ" Then
                                                        g3.DrawString("+", fonttype1, Brushes.Black, xx + b + 3, yy - 2)
                                                        g3.DrawString("-", fonttype1, Brushes.Black, xx + b + 3, yy + 8)
                                                        b = b + 17
                                                        c = c + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "^" Then
                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + b + 3, yy)
                                                            b = b + 12
                                                            c = c + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ò" Then
                                                                g3.DrawString("2", fonttype2, Brushes.Black, xx + b + 3, yy - 12)
                                                                b = b + 12
                                                                c = c + 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ó" Then
                                                                    g3.DrawString("3", fonttype2, Brushes.Black, xx + b + 3, yy - 12)
                                                                    b = b + 12
                                                                    c = c + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "#" Then
                                                                        st = st.Remove(0, 1) & "  "
                                                                        e = st.IndexOf("/")
                                                                        pstr = Strings.Left(st, e)
                                                                        st = st.Remove(0, e + 1) & "                   　  "
                                                                        e = st.IndexOf("#")
                                                                        qstr = Strings.Left(st, e)
                                                                        st = st.Remove(0, e) & "                    　 "
                                                                        b = b + 2
                                                                        If pstr = "0" Then
                                                                            g3.DrawString("0", fonttype1, Brushes.Black, xx + b, yy)
                                                                            b = b + 15
                                                                            c = c + 1
                                                                        Else

                                                                            If qstr = "1" Then
                                                                                g3.DrawString(pstr, fonttype1, Brushes.Black, xx + b, yy)
                                                                                b = b + pstr.Length * 15
                                                                                c = c + pstr.ToString.Length
                                                                            Else
                                                                                If pstr.ToString.Length < qstr.ToString.Length Then
                                                                                    f = (qstr.ToString.Length - pstr.ToString.Length) * 7
                                                                                    ' When the numerator is shorter, a root sign in it
                                                                                    ' is drawn and tracked, but no line is drawn under
                                                                                    ' it in this branch.
                                                                                    g10 = xx + b + 5
                                                                                    k11 = 0
                                                                                    l11 = 0
                                                                                    g11 = 0
                                                                                    x11 = 0
                                                                                    n11 = 0
                                                                                    For m = 0 To pstr.Length - 1
                                                                                        If pstr.Substring(m, 1) = "√" Then
                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, g10 + f, yy - 12)
                                                                                            l11 = g10 + 15 + 5
                                                                                            g10 = g10 + 15 + 2
                                                                                            k11 = 6
                                                                                            x11 = 2
                                                                                        Else
                                                                                            If pstr.Substring(m, 1) = "Æ" Then
                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, g10 + f, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, g10 + f, yy - 4)
                                                                                                g10 = g10 + 14
                                                                                            Else
                                                                                                If pstr.Substring(m, 1) = "^" Then
                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, g10 + f + 4, yy - 12)
                                                                                                    g10 = g10 + 10
                                                                                                Else
                                                                                                    If pstr.Substring(m, 1) >= "a" And pstr.Substring(m, 1) <= "z" Then
                                                                                                        g3.DrawString(pstr.Substring(m, 1), fonttype3, Brushes.Black, g10 + f, yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(pstr.Substring(m, 1), fonttype1, Brushes.Black, g10 + f, yy - 12)
                                                                                                    End If
                                                                                                    g10 = g10 + 14

                                                                                                End If

                                                                                            End If
                                                                                        End If

                                                                                        If k11 = 6 Then

                                                                                            If pstr.Substring(m, 1) = "+" Or pstr.Substring(m, 1) = "-" Then
                                                                                                n11 = g10 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                                    '↑√内の分子分母で関数がある場合
                                                                                    For m = 0 To qstr.Length - 1
                                                                                        If qstr.Substring(m, 1) >= "a" And qstr.Substring(m, 1) <= "z" Then
                                                                                            g3.DrawString(qstr.Substring(m, 1), fonttype3, Brushes.Black, xx + b + 5 + 15 * m, (23 + yy - 12 - 5) + 2)
                                                                                        Else
                                                                                            g3.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + 15 * m, 23 + yy - 12)
                                                                                        End If
                                                                                    Next
                                                                                    wd = qstr.ToString.Length * 13 + 5
                                                                                    g3.DrawLine(pen1b, xx + b + 5, 25 + yy - 12, xx + b + wd + 13, 25 + yy - 12)
                                                                                    b = b + wd + 7 + 5
                                                                                    c = c + qstr.ToString.Length + 1
                                                                                Else
                                                                                    f = (pstr.ToString.Length - qstr.ToString.Length) * 7
                                                                                    g10 = xx + b + 5
                                                                                    k11 = 0
                                                                                    l11 = 0
                                                                                    g11 = 0
                                                                                    x11 = 0
                                                                                    n11 = 0
                                                                                    For m = 0 To pstr.Length - 1
                                                                                        If pstr.Substring(m, 1) = "√" Then

                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, g10, yy - 12)
                                                                                            l11 = g10 + 15 + 5
                                                                                            g10 = g10 + 15 + 2
                                                                                            k11 = 6
                                                                                            x11 = 2
                                                                                        Else
                                                                                            If pstr.Substring(m, 1) = "Æ" Then

                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, g10, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, g10, yy - 4)
                                                                                                g10 = g10 + 14
                                                                                            Else
                                                                                                If pstr.Substring(m, 1) = "^" Then

                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, g10 + 4, yy - 12)
                                                                                                    g10 = g10 + 10
                                                                                                Else
                                                                                                    If pstr.Substring(m, 1) >= "a" And pstr.Substring(m, 1) <= "z" Then

                                                                                                        g3.DrawString(pstr.Substring(m, 1), fonttype3, Brushes.Black, g10, yy - 12 - 5 + 2)
                                                                                                    Else

                                                                                                        g3.DrawString(pstr.Substring(m, 1), fonttype1, Brushes.Black, g10, yy - 12)
                                                                                                    End If
                                                                                                    g10 = g10 + 14
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                        If k11 = 6 Then

                                                                                            If pstr.Substring(m, 1) = "+" Or pstr.Substring(m, 1) = "-" Then
                                                                                                n11 = g10 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                                    ' Same line-ending rule as in gyou2: the line under
                                                                                    ' the root stops before a "+" or "-" that follows
                                                                                    ' it, and otherwise runs to the numerator's end plus
                                                                                    ' 5.
                                                                                    If k11 = 6 Then
                                                                                        g11 = g10 + 5
                                                                                        If g11 > n11 And n11 > 0 Then

                                                                                            g3.DrawLine(pen1b, l11, yy - 11, n11, yy - 11)
                                                                                        Else

                                                                                            g3.DrawLine(pen1b, l11, yy - 11, g11, yy - 11)
                                                                                        End If
                                                                                    End If
                                                                                    '↑√内の分子分母で関数がある場合
                                                                                    For m = 0 To qstr.Length - 1
                                                                                        If qstr.Substring(m, 1) >= "a" And qstr.Substring(m, 1) <= "z" Then

                                                                                            g3.DrawString(qstr.Substring(m, 1), fonttype3, Brushes.Black, xx + b + 5 + f + x11 + 15 * m, (23 + yy - 12 - 5) + 2)
                                                                                        Else
                                                                                            g3.DrawString(qstr.Substring(m, 1), fonttype1, Brushes.Black, xx + b + 5 + f + x11 + 15 * m, 23 + yy - 12)
                                                                                        End If
                                                                                    Next
                                                                                    wd = pstr.ToString.Length * 14 + 5
                                                                                    g3.DrawLine(pen1b, xx + b + 5, 25 + yy - 12, xx + b + wd + 7 + k11, 25 + yy - 12)
                                                                                    b = b + wd + 7 + 5 + k11 - 5
                                                                                    c = c + pstr.ToString.Length + 1
                                                                                End If
                                                                            End If

                                                                        End If
                                                                    Else

                                                                        g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + b, yy)
                                                                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                            b = b + 14
                                                                            c = c + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "°" Then
                                                                                b = b + 12
                                                                            Else
                                                                                b = b + 28
                                                                            End If
                                                                            c = c + 2
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap limits and punctuation carry-over as in gyou2, drawn on img3.
            If c >= (su * 2) Or b > 27 * (su) Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + b, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                e = b

                c = 0
                yy = yy + d
                b = 0
            End If
            ' Drops the current character or closing marker; the padding added by the marker
            ' branches keeps this Remove from reaching an empty string within the fixed pass
            ' count.
            st = st.Remove(0, 1)

        Next
        g15.Dispose() : img15.Dispose()

    End Sub
    ''' <summary>
    ''' After a Yes/No prompt, puts PictureBox1's image, the scaled canvas rather than the full
    ''' page, on the clipboard. Passing True to SetDataObject keeps the data on the clipboard after
    ''' the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", _
MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        '「はい」が選択された時
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If

    End Sub

    ''' <summary>
    ''' Assembly order matters: the combo boxes are counted, then the fonts are chosen, the strings
    ''' copied and the page cleared. Only after that are the heading and both columns drawn, the
    ''' answers optionally redrawn inline, the divider added and the page scaled into the canvas.
    ''' gyou2 needs the fonts and strings in place, and the final scaling must come after all
    ''' drawing.
    ''' </summary>
    Private Sub Form97_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim zan As Boolean
        Dim z(7) As String
        Dim keis As Integer
        zan = False
        keis = 0
        ' The array is replaced by a 7-element one. The seven entries are distinct, so each combo
        ' box matches at most one of them, and keis ends as the number of the 30 boxes whose text
        ' is one of the entries (0 to 30). zan becomes True if at least one box matches.
        z = {"I1", "I2", "I3", "I4", "I5", "I6", "I7"}
        For i = 0 To 6
            If Form95.ComboBox1.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox2.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox3.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox4.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox5.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox6.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox7.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox8.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox9.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox10.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox11.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox12.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox13.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox14.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox15.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox16.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox17.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox18.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox19.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox20.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox21.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox22.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox23.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox24.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox25.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox26.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox27.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox28.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox29.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox30.Text = z(i) Then
                zan = True
                keis = keis + 1
            End If
        Next
        ' The radio button chooses the bold font set; otherwise the regular set is used. Both sets
        ' pair a body font with a smaller one for digits and an italic one for letters.
        If Form95.RadioButton1.Checked Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc

        End If

        ' Copies slots 1..100 from Form95. Slot 0 is not touched, and the layout below reads only
        ' slots 1..30.
        For i = 1 To 100
            monkota(i) = Form95.monkota(i)
            monkotas(i) = Form95.monkotas(i)
            mondai(i) = Form95.mondai(i)
            za(i) = Form95.za(i)
        Next
        ' A new Bitmap starts fully transparent, so the page is filled white first. That gives the
        ' print and the canvas an opaque background matching the white boxes behind the stretched
        ' glyphs.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Dim str, moi As String
        ' Picks one of three heading sentences: one when all 30 boxes matched (keis = 30), a
        ' second when only some did, and a third when none did.
        If zan Then

            If keis = 30 Then
                str = "　次の比例式の値を求めなさい。"
            Else
                str = "　次の式で，方程式の時は解を，比例式の時は比例式の値を求めなさい。"
            End If
        Else
            str = "　次の式の方程式の解を求めなさい。"
        End If
        moi = "問"
        ' The heading goes at the top-left with a capacity of 50 full-width characters, wider than
        ' the 35 used for problems.
        Call gyou2(0, 0, moi & str, 50)

        ' Rows are 121 pixels apart: y = 121 * it - 40 gives 81 for problem 1 and 1775 for problem
        ' 15, and the answer line sits 50 pixels below each problem. Problems 10 to 15 start 14
        ' pixels further left, one half-width cell, so the text after their wider two-digit
        ' numbers lines up with problems 1 to 9.
        For it = 1 To 15

            If it > 9 Then
                Call gyou2(36, 121 * it - 40, "(" & it.ToString & ")" & " " & mondai(it), 35)
                Call gyou2(36, 121 * it - 40 + 50, "    " & monkotas(it), 35)
            Else

                Call gyou2(50, 121 * it - 40, "(" & it.ToString & ")" & " " & mondai(it), 35)
                Call gyou2(50, 121 * it - 40 + 50, "    " & monkotas(it), 35)
            End If
        Next

        For it = 16 To 30

            ' The right column starts at x = 686, 36 pixels right of the divider, and problems 16
            ' to 30 reuse the row heights of problems 1 to 15.
            Call gyou2(686, 121 * (it - 15) - 40, "(" & it.ToString & ")" & " " & mondai(it), 35)
            Call gyou2(686, 121 * (it - 15) - 40 + 50, "    " & monkotas(it), 35)
        Next
        ' When monnum is 10, the rows of the first pass are blanked below the heading (row 1
        ' starts at y = 81) and each problem line is drawn again at the same position with " ="
        ' and the answer appended.
        If monnum = 10 Then
            ' The fill starts at y = 81, where the problem rows begin, and its height is the full
            ' page height, so it clears everything from there to the bottom edge.
            g.FillRectangle(Brushes.White, 0, 81, img.Width, img.Height)
            For it = 1 To 15

                If it > 9 Then
                    Call gyou2(36, 121 * it - 40, "(" & it.ToString & ")" & " " & mondai(it) & " =" & monkotas(it), 35)
                Else

                    Call gyou2(50, 121 * it - 40, "(" & it.ToString & ")" & " " & mondai(it) & " =" & monkotas(it), 35)
                End If
            Next

            For it = 16 To 30

                Call gyou2(686, 121 * (it - 15) - 40, "(" & it.ToString & ")" & " " & mondai(it) & " =" & monkotas(it), 35)
            Next
        End If
        ' Vertical divider between the two columns, from just under the heading to near the bottom
        ' of the 1935-pixel page.
        g.DrawLine(pen1b, 650, 50, 650, 1910)

        ' Scales the finished page to 610x908, about 0.469 on both axes, and shows the result. The
        ' full-size page stays in img for printing.
        gc.DrawImage(img, 0, 0, 610, 908)
        PictureBox1.Image = canvas

    End Sub
End Class
