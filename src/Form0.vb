''' <summary>
''' The shared drawing base of the forms that inherit it: a copy of Form43's renderer (kakko,
''' gkakko, gyou2, gyou23, LenB) with the fonts it uses. gyou2 and gkakko draw on img through g,
''' gyou23 and kakko on img3 through g3; canvas is the reduced preview. fonttype1 to fonttype3 hold
''' the regular set until a sheet picks the bold one.
''' </summary>
Public Class Form0
    Inherits Form

    ''' <summary>
    ''' canvas and img have nearly the same proportions. 610/1300 and 908/1935 each come to about
    ''' 0.469, so img scaled by that factor fills canvas exactly. The bitmap is created once per
    ''' form instance and lasts as long as the form does.
    ''' </summary>
    Public canvas As New Bitmap(610, 908)
    ''' <summary>
    ''' Field initializers run in declaration order, so canvas already exists when
    ''' Graphics.FromImage reads it here. Moving this line above the canvas declaration would pass
    ''' Nothing and throw while the form is being constructed. The same order must hold for g after
    ''' img and for g3 after img3.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the page that gyou2 and gkakko draw on through g. No method here clears it, so each
    ''' call adds to what earlier calls drew. A fresh page needs an explicit fill before drawing.
    ''' </summary>
    Public img As New Bitmap(1300, 1935)
    ''' <summary>
    ''' g is bound to img for the form's lifetime and no method here disposes it. gyou2 and gkakko
    ''' draw through it directly.
    ''' </summary>
    Public g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img3 is much smaller than img, at 300 by 600 px. gyou23 and kakko draw onto it through g3.
    ''' GDI+ clips anything placed past its right or bottom edge without raising an error, so text
    ''' that runs too wide or too low silently loses glyphs.
    ''' </summary>
    Public img3 As New Bitmap(300, 600)
    Public g3 As Graphics = Graphics.FromImage(img3)

    ''' <summary>
    ''' Font sizes are in points, but every advance in gyou2 and gyou23 is a fixed pixel count: 14
    ''' px for a single-byte character and 28 px for a full-width one. Enlarging a font here
    ''' therefore makes glyphs overlap rather than spreading the text out.
    ''' </summary>
    Public fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntc is used only for the brace that kakko and gkakko stretch, whatever fonttype1 holds at
    ''' the time.
    ''' </summary>
    Public fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the font fonttype3 starts with, so lower-case letters in gyou2 and gyou23 are
    ''' italic Times New Roman unless fonttype3 is repointed.
    ''' </summary>
    Public fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' fntccb is the bold italic partner of fntcc. Like fntb and fnttb, it has no effect until it
    ''' is assigned to one of the fonttype fields.
    ''' </summary>
    Public fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    ''' <summary>
    ''' fntb is the bold partner of fnt. fonttype1 draws in it only after being pointed at it.
    ''' </summary>
    Public fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' fnttb is the bold partner of fntt. fntt is the small face that fonttype2 starts with, and
    ''' the ^, ~, Ò and Ó tokens draw their small digits in whichever of the two fonttype2 holds.
    ''' </summary>
    Public fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Public fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' pen1b draws every line these methods make that is not a glyph: root overlines, the ¢ arc and
    ''' fraction bars. At 1 px wide, each of these is a single pixel row at the y it is given.
    ''' </summary>
    Public pen1b As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Font is a reference type, so fonttype1 to fonttype3 refer to the same Font objects as fnt,
    ''' fntt and fntcc rather than holding copies. These initializers also depend on order: they
    ''' must stay below the fields they read, or they would receive Nothing.
    ''' </summary>
    Public fonttype1 As Font = fnt
    Public fonttype2 As Font = fntt
    Public fonttype3 As Font = fntcc

    ''' <summary>
    ''' LenB returns how many bytes the string takes in Shift_JIS. "5" gives 1 and "あ" gives 2, so a
    ''' string is entirely single-byte exactly when its Length equals LenB. gyou2 and gyou23 use
    ''' this to choose between a 14 px and a 28 px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up again on every call, which in gyou2 and gyou23 means once per
        ' plain character. On .NET Core and later, Shift_JIS is available only after
        ' CodePagesEncodingProvider has been registered; without that, GetEncoding throws.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Draws a stretched { onto img3 through g3. The local img and g hide the fields of the same
    ''' names, so g3 is the only field drawn on. bai sets the drawn height, and the glyph is placed
    ''' 10 px left of and 13 px above xx, yy.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' The scratch image is 30 by 60 px, and the DrawImage below maps it onto a 30 by bai
        ' rectangle, so only the height changes. With bai = 120 the brace is drawn twice as tall;
        ' with bai = 60 it keeps its own size.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        ' The white fill makes the pasted rectangle opaque. It blanks a 30 by bai area of img3
        ' starting at xx - 10, yy - 13, so anything already there is covered and must be drawn
        ' again after the brace.
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        ' Both scratch objects are created anew on every call and released here, so repeated
        ' braces do not build up undisposed GDI+ objects.
        g.Dispose() : img.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, but draws onto the print image through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' These scratch objects are named img1 and g1, so they do not hide the fields. The g used
        ' below is the form's own, and the brace lands on img.
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' As in kakko, a white 30 by bai rectangle at xx - 10, yy - 13 is blanked, here on img.
        ' With bai = 90 the 60 px glyph is stretched by a factor of 1.5.
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose() : img1.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one marked-up line of problem text onto the print image through g, wrapping after su
    ''' full-width characters, in the font set fonttype1 to fonttype3 holds. An empty st draws
    ''' nothing.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '入力・問題文
        ' One scratch bitmap is created per call and reused for every bracket in the line. Each
        ' use fills it white first, so one bracket's glyph never shows through the next.
        Dim img44 As New Bitmap(50, 100)
        Dim g44 As Graphics = Graphics.FromImage(img44)
        ' hantei is local, so each call starts with denominators on their normal row, whatever an
        ' earlier call left it at.
        Dim hantei As Boolean = False
        ' These work variables are shared by the two fraction branches. x3, x2, x0, x4, ss1, blk
        ' and kagi are reset at the start of every fraction, so a root or offset from an earlier
        ' fraction on the same line does not carry into the next one.
        Dim x, x0, x2, x3, x4, ss1, blk, jl, kagi, suuji As Integer
        Dim str, stra, hi, mi As String
        'su = 字数 hs = スペース数
        Dim hs As Integer = 40
        ' Text is drawn 12 px below the given yy. Fractions and raised exponents are placed
        ' relative to this shifted baseline.
        yy = 12 + yy 'hs = 行間
        ' px is the x offset from xx on the current line. Each branch advances it by a fixed width
        ' for what it drew, and it returns to 0 on each wrap.
        Dim px As Integer = 0
        ' sj1 counts the units drawn on the current line. Letters, brackets, exponents and ± add
        ' one each, while the token branches add the length of their enclosed text.
        Dim sj1 As Integer = 0
        ' The upper bound is read once from the original length, so the loop always runs that many
        ' passes. Each pass drops one character at its end. The tokens that consume several
        ' characters at once (&, @, ¢, #) append spaces so st never runs empty, and the surplus
        ' passes draw those spaces.
        For i As Integer = 1 To st.Length
            ' Þ and Ý only switch hantei on and off and draw nothing. hantei affects only fraction
            ' denominators, which drop 4 px while it is True. It stays set for the rest of the
            ' call, across later fractions.
            If Strings.Left(st, 1) = "Þ" Then
                hantei = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    hantei = False
                Else
                    ' Lower-case letters use fonttype3, an italic Times New Roman, and sit 4 px
                    ' higher than other text. m and w advance 22 px, all others 15.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + px, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            px += 22
                        Else
                            px += 15
                        End If
                        ' A letter counts one unit whether it advanced 15 or 22 px, so a run of m
                        ' and w wraps on width before count. With su = 35, the 43rd such letter
                        ' takes px to 946, past the 945 px limit, long before the 70-unit limit.
                        sj1 += 1
                    Else
                        If Strings.Left(st, 1) = "~" Then
                            ' ~ draws its 3 on the text row itself, 3 px right of px. Ó raises the
                            ' same digit by 12 px.
                            g.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy)
                            px += 12
                            sj1 += 1
                        Else
                            ' The bracket is drawn into the 50x100 scratch image and pasted at
                            ' 50x200, doubling its height so it spans both rows of a fraction. The
                            ' scratch image is filled white and pasted opaquely, so the whole
                            ' 50x200 area is blanked. Anything meant to show there must be drawn
                            ' afterwards.
                            If Strings.Left(st, 1) = "Í" Then   '(
                                g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                ' The glyph is drawn 7 px left of the scratch origin, pulling it
                                ' toward the left edge of the pasted area. The closing brackets
                                ' use -4 instead.
                                g44.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                ' Pasting at yy - 12 puts the bracket's top at the y the caller
                                ' passed for this line, which is also a fraction's numerator row.
                                ' The 200 px height carries it well past the denominator row at yy
                                ' + 11.
                                g.DrawImage(img44, xx + px + 5, yy - 12, 50, 200)
                                ' The pasted area is 50 px wide but px advances only 11. The
                                ' following glyphs are therefore drawn inside the blanked area,
                                ' over it.
                                px += 11
                                sj1 += 1
                            Else
                                If Strings.Left(st, 1) = "Ì" Then   ')
                                    g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g44.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                    ' A closing bracket is pasted 3 px right of px rather than 5,
                                    ' keeping it close to the glyph before it.
                                    g.DrawImage(img44, xx + px + 3, yy - 12, 50, 200)
                                    ' 14 - 5 + 3 gives a 12 px advance for a closing bracket,
                                    ' against 11 for an opening one.
                                    px += 14 - 5 + 3
                                    sj1 += 1
                                Else
                                    If Strings.Left(st, 1) = "Ú" Then   '{
                                        g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        ' Braces use the same -7 and -4 offsets and the same 11
                                        ' and 12 px advances as round brackets, so swapping a
                                        ' bracket type never changes a line's width.
                                        g44.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                        g.DrawImage(img44, xx + px + 5, yy - 12, 50, 200)
                                        px += 11
                                        sj1 += 1
                                    Else
                                        If Strings.Left(st, 1) = "Ù" Then   '}
                                            g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g44.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                            g.DrawImage(img44, xx + px + 3, yy - 12, 50, 200)
                                            px += 14 - 5 + 3
                                            sj1 += 1
                                        Else
                                            ' &text& draws a square root: a √, then the text 19 px
                                            ' to its right, with an overline across the last
                                            ' text.Length * 16 px. For "12" the advance is 2 * 16
                                            ' + 24 = 56 px and the line covers the final 32 px. A
                                            ' closing & must follow; without it IndexOf gives -1
                                            ' and Left throws.
                                            If Strings.Left(st, 1) = "&" Then
                                                ' These three spaces and the str.Length + 2 spaces
                                                ' appended below replace the characters consumed
                                                ' here, so the fixed number of passes still finds
                                                ' characters to remove.
                                                st = st.Remove(0, 1) & "   "
                                                ' x is the position of the closing & in the
                                                ' shortened st. For "&12&+1", st becomes "12&+1"
                                                ' plus three spaces, so x = 2 and str = "12".
                                                x = st.IndexOf("&")
                                                str = Strings.Left(st, x)
                                                stra = ""
                                                For j As Integer = 1 To str.Length + 2
                                                    stra &= " "
                                                Next
                                                ' Removing only x characters leaves the closing & at
                                                ' the front of st, where the Remove at the end of
                                                ' the pass discards it. Continuing the example, st
                                                ' becomes "&+1" followed by seven spaces.
                                                st = st.Remove(0, x) & stra
                                                g.DrawString("√", fonttype1, Brushes.Black, xx + px + 3, yy)
                                                g.DrawString(str, fonttype1, Brushes.Black, xx + px + 3 + 19, yy)
                                                px += str.Length * 16 + 24
                                                ' The √ counts as one unit on top of the text's
                                                ' characters, so "&12&" adds 3 to sj1 while
                                                ' advancing 56 px.
                                                sj1 += str.Length + 1
                                                ' The overline is drawn after px has advanced, so it
                                                ' reaches back str.Length * 16 px from the new right
                                                ' edge, at yy + 1 near the top of the text row.
                                                g.DrawLine(pen1b, xx + px - str.Length * 16, yy + 1, xx + px, yy + 1)
                                            Else
                                                ' @text@ draws the text at normal size and position,
                                                ' advancing 16 px per character. The closing @ is
                                                ' required, as for &.
                                                If Strings.Left(st, 1) = "@" Then   '何乗
                                                    st = st.Remove(0, 1) & "   "
                                                    ' Parsing matches the & case. The closing @ is left
                                                    ' at the front of st for the end-of-pass Remove.
                                                    x = st.IndexOf("@")
                                                    str = Strings.Left(st, x)
                                                    stra = ""
                                                    For j As Integer = 1 To str.Length + 2
                                                        stra &= " "
                                                    Next
                                                    st = st.Remove(0, x) & stra
                                                    g.DrawString(str, fonttype1, Brushes.Black, xx + px + 3, yy)
                                                    ' Text between @ marks advances 16 px per character
                                                    ' whatever its width, 2 px more than a plain
                                                    ' single-byte character, and adds one unit per
                                                    ' character.
                                                    px += str.Length * 16
                                                    sj1 += str.Length
                                                Else
                                                    ' ¢text¢ draws the text and an arc 24 by 10 px.
                                                    ' Sweeping 170 degrees from 185 makes it the upper
                                                    ' half of the ellipse. The closing ¢ is required, as
                                                    ' for &.
                                                    If Strings.Left(st, 1) = "¢" Then   'なく
                                                        st = st.Remove(0, 1) & "   "
                                                        x = st.IndexOf("¢")
                                                        str = Strings.Left(st, x)
                                                        stra = ""
                                                        For j As Integer = 1 To str.Length + 2
                                                            stra &= " "
                                                        Next
                                                        st = st.Remove(0, x) & stra
                                                        g.DrawString(str, fonttype1, Brushes.Black, xx + px + 3, yy)
                                                        px += str.Length * 16
                                                        sj1 += str.Length
                                                        ' For "¢12¢", px has advanced 32, so the arc starts
                                                        ' 8 px right of the old px. Its 24 px width centres
                                                        ' it 20 px in, within 1 px of the middle of the
                                                        ' text, which is drawn from +3 to +35.
                                                        g.DrawArc(pen1b, xx + px - str.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                    Else
                                                        ' Æ builds ± from a + raised 2 px and a - lowered 8
                                                        ' px at the same x.
                                                        If Strings.Left(st, 1) = "Æ" Then   '+-
                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + px + 3, yy - 2)
                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + px + 3, yy + 8)
                                                            ' Æ advances 17 px and counts one unit, although it
                                                            ' stacks two glyphs.
                                                            px += 17
                                                            sj1 += 1
                                                        Else
                                                            ' ^ and ~ draw a small 2 or 3 in fonttype2 on the
                                                            ' text line. Ò and Ó draw the same digits 12 px
                                                            ' higher.
                                                            If Strings.Left(st, 1) = "^" Then   'OK2乗わかりづらい
                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy)
                                                                px += 12
                                                                sj1 += 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ò" Then   '上に2乗
                                                                    ' Ò draws at yy - 12, the numerator row of a
                                                                    ' fraction, so its 2 lines up with a fraction's
                                                                    ' upper line.
                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                                    px += 12
                                                                    sj1 += 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "Ó" Then   '上に3乗
                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                                        px += 12
                                                                        sj1 += 1
                                                                    Else
                                                                        ' #numerator/denominator# draws a fraction. Both the
                                                                        ' / and the closing # must be present, or IndexOf
                                                                        ' returns -1 and Left throws. A numerator of "0"
                                                                        ' prints just 0, and a denominator of "1" prints the
                                                                        ' numerator inline; otherwise the two parts are
                                                                        ' stacked.
                                                                        If Strings.Left(st, 1) = "#" Then   '分数
                                                                            ' The spaces appended here and below keep st long
                                                                            ' enough for the remaining passes once the
                                                                            ' numerator, slash and denominator have been
                                                                            ' removed.
                                                                            st = st.Remove(0, 1) & "  "
                                                                            x = st.IndexOf("/")
                                                                            hi = Strings.Left(st, x)
                                                                            st = st.Remove(0, x + 1) & "                   　  "
                                                                            ' The # search begins only after the numerator and
                                                                            ' slash have been removed, so a # in the numerator
                                                                            ' is never taken as the closing mark. A # inside the
                                                                            ' denominator would end mi there.
                                                                            x = st.IndexOf("#")
                                                                            mi = Strings.Left(st, x)
                                                                            st = st.Remove(0, x) & "                    　 "
                                                                            ' Every fraction form, including the bare 0 and the
                                                                            ' inline whole number, starts 2 px right of the
                                                                            ' preceding glyph.
                                                                            px += 2
                                                                            ' This is a string comparison, so only a numerator
                                                                            ' of exactly "0" takes this path; "00" is drawn as
                                                                            ' an ordinary fraction. The denominator is parsed
                                                                            ' but not drawn, and the result advances 15 px and
                                                                            ' counts one unit.
                                                                            If hi = "0" Then
                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + px, yy)
                                                                                px += 15
                                                                                sj1 += 1
                                                                            Else
                                                                                ' Only a denominator of exactly "1" prints inline.
                                                                                ' "#3/1#" prints 3 at 15 px per character, while
                                                                                ' "#3/01#" is stacked.
                                                                                If mi = "1" Then
                                                                                    g.DrawString(hi, fonttype1, Brushes.Black, xx + px, yy)
                                                                                    px += hi.Length * 15
                                                                                    sj1 += hi.ToString.Length
                                                                                Else
                                                                                    ' A numerator with fewer characters is centred over
                                                                                    ' the denominator by x3 = 7 px per missing
                                                                                    ' character, half of the 14 px step. For example,
                                                                                    ' "1" over "12" gives x3 = 7.
                                                                                    If hi.ToString.Length < mi.ToString.Length Then 'hi < mi
                                                                                        x3 = (mi.ToString.Length - hi.ToString.Length) * 7
                                                                                        ' x2 walks across the numerator in absolute x,
                                                                                        ' starting 5 px right of px. x3 is added only when
                                                                                        ' drawing, so x2 itself stays uncentred.
                                                                                        x2 = xx + px + 5
                                                                                        blk = 0
                                                                                        x4 = 0
                                                                                        x0 = 0
                                                                                        ss1 = 0
                                                                                        kagi = 0
                                                                                        For j As Integer = 0 To hi.Length - 1
                                                                                            ' After a √ the numerator advances 17 px and blk
                                                                                            ' becomes 6, which widens the fraction bar by 6 px.
                                                                                            ' x4 marks where the root's overline starts, 3 px
                                                                                            ' past the next glyph.
                                                                                            If hi.Substring(j, 1) = "√" Then  'hi
                                                                                                g.DrawString("√", fonttype1, Brushes.Black, x2 + x3, yy - 12)
                                                                                                x4 = x2 + 15 + 5
                                                                                                x2 = x2 + 15 + 2
                                                                                                blk = 6
                                                                                                ss1 = 2
                                                                                                x0 = x2
                                                                                                ' jl counts from the first √ to the end of hi, the √
                                                                                                ' included. For hi = "√3" it is 2.
                                                                                                jl = hi.Length - hi.IndexOf("√")
                                                                                            Else
                                                                                                If hi.Substring(j, 1) = "Æ" Then
                                                                                                    ' In a numerator, ± puts the + 2 px above the
                                                                                                    ' numerator row and the - 8 px below it, and
                                                                                                    ' advances 14 px like an ordinary character.
                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, x2 + x3, yy - 14)
                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, x2 + x3, yy - 4)
                                                                                                    x2 += 14
                                                                                                Else
                                                                                                    If hi.Substring(j, 1) = "^" Then
                                                                                                        ' In a numerator, ^ draws its 2 on the numerator
                                                                                                        ' row, 4 px right, and advances 10 px.
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, x2 + x3 + 4, yy - 12)
                                                                                                        x2 += 10
                                                                                                    Else
                                                                                                        ' Numerator letters are drawn at yy - 15, 3 px above
                                                                                                        ' the other numerator characters, and take the same
                                                                                                        ' 14 px step.
                                                                                                        If hi.Substring(j, 1) >= "a" And hi.Substring(j, 1) <= "z" Then
                                                                                                            g.DrawString(hi.Substring(j, 1), fonttype3, Brushes.Black, x2 + x3, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g.DrawString(hi.Substring(j, 1), fonttype1, Brushes.Black, x2 + x3, yy - 12)
                                                                                                        End If
                                                                                                        x2 += 14
                                                                                                    End If
                                                                                                End If
                                                                                                If blk = 6 Then
                                                                                                    If hi.Substring(j, 1) = "+" Or hi.Substring(j, 1) = "-" Then
                                                                                                        kagi = x2 + 5 - 14
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                        ' The overline is drawn whenever the numerator holds a
                                                                                        ' √. It runs 15 px for each character from the √ to
                                                                                        ' the end, less 7.
                                                                                        If hi.IndexOf("√") >= 0 Then
                                                                                            ' For hi = "√3" over "123", x3 = 7 and x0 is 22 px
                                                                                            ' past px. With jl = 2, the line runs from 29 to 52
                                                                                            ' px past px at yy - 11.
                                                                                            g.DrawLine(pen1b, x0 + x3, yy - 11, x0 + x3 + 15 * jl - 7, yy - 11)
                                                                                        End If
                                                                                        ' Denominator characters step 15 px from px + 5 on
                                                                                        ' the row at yy + 11, 23 px below the numerator.
                                                                                        ' Here the denominator is the wider part, so it gets
                                                                                        ' no x3 shift.
                                                                                        For j As Integer = 0 To mi.Length - 1
                                                                                            If mi.Substring(j, 1) >= "a" And mi.Substring(j, 1) <= "z" Then
                                                                                                g.DrawString(mi.Substring(j, 1), fonttype3, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                            Else
                                                                                                If mi.Substring(j, 1) = "^" Then
                                                                                                    ' A ^ in the denominator draws its 2 px lower than
                                                                                                    ' the denominator row. Like every denominator
                                                                                                    ' character, it fills one 15 px slot.
                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12 + 2)
                                                                                                Else
                                                                                                    ' ß and á draw a √ in the denominator with an
                                                                                                    ' overline 10 or 25 px long. They also switch hantei
                                                                                                    ' on, so the following denominator characters drop 4
                                                                                                    ' px to line up with the root.
                                                                                                    If mi.Substring(j, 1) = "ß" Then
                                                                                                        ' With ß at j = 0, the √ is drawn at px + 5, 4 px
                                                                                                        ' lower than the usual denominator row. Its overline
                                                                                                        ' runs from px + 30 to px + 40 at yy + 16; á extends
                                                                                                        ' it to px + 55.
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 8)
                                                                                                        hantei = True
                                                                                                        g.DrawLine(pen1b, xx + px + 15 + 15 * (j + 1), 25 + yy - 9, xx + px + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                                                                                                    Else
                                                                                                        If mi.Substring(j, 1) = "á" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 8)
                                                                                                            hantei = True
                                                                                                            g.DrawLine(pen1b, xx + px + 15 + 15 * (j + 1), 25 + yy - 9, xx + px + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If hantei = False Then
                                                                                                                g.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12)
                                                                                                                g.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12)
                                                                                                            Else
                                                                                                                ' With hantei set, the character goes to yy + 15
                                                                                                                ' instead of yy + 11, level with the √ drawn by ß or
                                                                                                                ' á.
                                                                                                                g.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 8)
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                        ' Here the bar width follows the denominator at 13
                                                                                        ' px per character. For a two-character denominator,
                                                                                        ' suuji = 31, the bar runs from +5 to +44 and px
                                                                                        ' advances 43.
                                                                                        suuji = mi.ToString.Length * 13 + 5
                                                                                        ' The bar lies at yy + 13, 25 px below the numerator
                                                                                        ' row at yy - 12, and always starts 5 px past px.
                                                                                        g.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + suuji + 13, 25 + yy - 12)
                                                                                        px += suuji + 7 + 5
                                                                                        ' A fraction counts its denominator length plus one
                                                                                        ' unit.
                                                                                        sj1 += mi.ToString.Length + 1
                                                                                    Else 'hi > mi
                                                                                        ' Equal lengths land here too, with x3 = 0.
                                                                                        x3 = (hi.ToString.Length - mi.ToString.Length) * 7
                                                                                        x2 = xx + px + 5
                                                                                        blk = 0
                                                                                        x4 = 0
                                                                                        x0 = 0
                                                                                        ss1 = 0
                                                                                        kagi = 0
                                                                                        For j As Integer = 0 To hi.Length - 1
                                                                                            If hi.Substring(j, 1) = "√" Then  'hi
                                                                                                ' In this branch the numerator is the wider part, so
                                                                                                ' the √ and the other numerator glyphs are drawn at
                                                                                                ' x2 with no x3 shift. x3 moves the denominator
                                                                                                ' instead.
                                                                                                g.DrawString("√", fonttype1, Brushes.Black, x2, yy - 12)
                                                                                                x4 = x2 + 15 + 5
                                                                                                x2 += 15 + 2
                                                                                                blk = 6
                                                                                                ss1 = 2
                                                                                            Else
                                                                                                If hi.Substring(j, 1) = "Æ" Then

                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, x2, yy - 14)
                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, x2, yy - 4)
                                                                                                    x2 += 14

                                                                                                Else
                                                                                                    If hi.Substring(j, 1) = "^" Then
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, x2 + 4, yy - 12)
                                                                                                        x2 += 10
                                                                                                    Else
                                                                                                        If hi.Substring(j, 1) >= "a" And hi.Substring(j, 1) <= "z" Then
                                                                                                            g.DrawString(hi.Substring(j, 1), fonttype3, Brushes.Black, x2, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g.DrawString(hi.Substring(j, 1), fonttype1, Brushes.Black, x2, yy - 12)
                                                                                                        End If
                                                                                                        x2 += 14
                                                                                                    End If
                                                                                                End If
                                                                                                ' While a root is open, each + or - records its left
                                                                                                ' edge + 5 in kagi. kagi is overwritten each time,
                                                                                                ' so only the last sign counts.
                                                                                                If blk = 6 Then
                                                                                                    If hi.Substring(j, 1) = "+" Or hi.Substring(j, 1) = "-" Then
                                                                                                        kagi = x2 + 5 - 14
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                        ' The root's overline ends at kagi when a sign
                                                                                        ' followed the root, leaving the sign uncovered.
                                                                                        ' Otherwise it runs to 5 px past the last glyph.
                                                                                        If blk = 6 Then
                                                                                            x0 = x2 + 5
                                                                                            ' Take hi = "√2+1" with the numerator starting at S.
                                                                                            ' Then x4 = S + 20, the + sets kagi = S + 36, and x2
                                                                                            ' ends at S + 59, so x0 = S + 64. The overline runs
                                                                                            ' from S + 20 to S + 36 and covers only the 2.
                                                                                            If x0 > kagi And kagi > 0 Then
                                                                                                g.DrawLine(pen1b, x4, yy - 11, kagi, yy - 11)
                                                                                            Else
                                                                                                g.DrawLine(pen1b, x4, yy - 11, x0, yy - 11)
                                                                                            End If
                                                                                        End If
                                                                                        For j As Integer = 0 To mi.Length - 1
                                                                                            If mi.Substring(j, 1) >= "a" And mi.Substring(j, 1) <= "z" Then
                                                                                                ' The denominator is shifted by x3 to centre it
                                                                                                ' under the longer numerator. It is moved a further
                                                                                                ' ss1 = 2 px when the numerator holds a root.
                                                                                                g.DrawString(mi.Substring(j, 1), fonttype3, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                            Else
                                                                                                If mi.Substring(j, 1) = "^" Then
                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12 + 2)
                                                                                                Else
                                                                                                    If mi.Substring(j, 1) = "ß" Then
                                                                                                        ' The ß and á roots take the same x3 + ss1 shift as
                                                                                                        ' the other denominator characters, so their
                                                                                                        ' overlines move with them.
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 8)
                                                                                                        hantei = True
                                                                                                        g.DrawLine(pen1b, xx + px + 15 + x3 + ss1 + 15 * (j + 1), 25 + yy - 9, xx + px + 15 + x3 + ss1 + 15 * (j + 1) + 10, 25 + yy - 9)
                                                                                                    Else
                                                                                                        If mi.Substring(j, 1) = "á" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 8)
                                                                                                            hantei = True
                                                                                                            g.DrawLine(pen1b, xx + px + 15 + x3 + ss1 + 15 * (j + 1), 25 + yy - 9, xx + px + 15 + x3 + ss1 + 15 * (j + 1) + 25, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If hantei = False Then
                                                                                                                g.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12)
                                                                                                            Else
                                                                                                                g.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 8)
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                        ' Here the bar width follows the numerator at 14 px
                                                                                        ' per character plus blk. For "12" over "5": x3 = 7,
                                                                                        ' suuji = 33, the bar runs from +5 to +40 and px
                                                                                        ' advances 40.
                                                                                        suuji = hi.ToString.Length * 14 + 5
                                                                                        ' For hi = "√2+1" over "3", x3 = 21, suuji = 61 and
                                                                                        ' blk = 6. The bar runs from px + 5 to px + 74 and
                                                                                        ' px advances 74, since the +5 and -5 cancel.
                                                                                        g.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + suuji + 7 + blk, 25 + yy - 12)
                                                                                        px += suuji + 7 + 5 + blk - 5
                                                                                        ' A fraction here counts its numerator length plus
                                                                                        ' one unit.
                                                                                        sj1 += hi.ToString.Length + 1
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            ' A plain character is drawn at xx + px with no 3 px
                                                                            ' inset, unlike the token branches.
                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + px, yy)
                                                                            ' A length equal to LenB means a single-byte
                                                                            ' Shift_JIS character, which advances 14 px and
                                                                            ' counts one unit. Anything else is full-width: 28
                                                                            ' px and two units, except ° which advances only 12
                                                                            ' px but still counts two.
                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                px += 14
                                                                                sj1 += 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                    px += 12
                                                                                Else
                                                                                    px += 28
                                                                                End If
                                                                                sj1 += 2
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
            ' sj1 counts half-width units, with a full-width character adding 2. A line therefore
            ' breaks after su full-width characters, or earlier once px passes 27 px per
            ' character. For su = 35 that is 70 units or more than 945 px.
            If sj1 >= su * 2 Or px > 27 * su Then
                ' A following full stop or comma is drawn at the end of the current line rather
                ' than opening the next one. Appending a space and removing one character leaves
                ' the punctuation first, so the Remove below consumes it while the length stays
                ' the same.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current px, past the limit, on the old row
                    ' before yy moves down.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + px, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                ss1 = px   '終段
                ' sj1 and px both restart, so the next row is measured from zero against both
                ' limits.
                sj1 = 0     '文字数
                ' Each wrapped line moves down hs = 40 px and starts again at xx.
                yy = yy + hs '次段
                px = 0
            End If
            ' This drops the character just handled. st must still hold at least one character
            ' here, because Remove(0, 1) on an empty string throws ArgumentOutOfRangeException.
            ' The padding added by the multi-character tokens and by the punctuation case keeps it
            ' filled.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch objects are released here. The field g and its img stay alive, so
        ' successive calls accumulate on the same page.
        g44.Dispose() : img44.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrapping as gyou2, but drawn onto img3 through g3. It has no handling for Þ,
    ''' Ý, ß or á.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '入力・問題文
        ' As in gyou2, one scratch bitmap per call serves every bracket, but the brackets are
        ' pasted onto img3.
        Dim img44 As New Bitmap(50, 100)
        Dim g44 As Graphics = Graphics.FromImage(img44)
        ' The work variables match gyou2's, without jl, and are reset the same way at each
        ' fraction.
        Dim x, x0, x2, x3, x4, ss1, blk, kagi, suuji As Integer
        Dim str, stra, hi, mi As String
        'su = 字数 hs = スペース数
        Dim hs As Integer = 40
        ' The same 12 px shift applies. A call with yy = 0 places brackets and the numerator row
        ' at img3's top edge and ordinary text 12 px down.
        yy = 12 + yy 'hs = 行間
        Dim px As Integer = 0
        Dim sj1 As Integer = 0
        For i As Integer = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + px, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    px += 22
                Else
                    px += 15
                End If
                sj1 += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy)
                    px += 12
                    sj1 += 1
                Else
                    If Strings.Left(st, 1) = "Í" Then   '(
                        g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g44.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        ' On the 600 px img3, a bracket on the third wrapped line of a call that
                        ' started at yy = 0 is pasted from y = 80 down to 280.
                        g3.DrawImage(img44, xx + px + 5, yy - 12, 50, 200)
                        px += 11
                        sj1 += 1
                    Else
                        If Strings.Left(st, 1) = "Ì" Then   ')
                            g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g44.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                            g3.DrawImage(img44, xx + px + 3, yy - 12, 50, 200)
                            px += 14 - 5 + 3
                            sj1 += 1
                        Else
                            If Strings.Left(st, 1) = "Ú" Then   '{
                                g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                g44.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                g3.DrawImage(img44, xx + px + 5, yy - 12, 50, 200)
                                px += 11
                                sj1 += 1
                            Else
                                If Strings.Left(st, 1) = "Ù" Then   '}
                                    g44.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g44.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                    g3.DrawImage(img44, xx + px + 3, yy - 12, 50, 200)
                                    px += 14 - 5 + 3
                                    sj1 += 1
                                Else
                                    If Strings.Left(st, 1) = "&" Then
                                        st = st.Remove(0, 1) & "   "
                                        x = st.IndexOf("&")
                                        str = Strings.Left(st, x)
                                        stra = ""
                                        For j As Integer = 1 To str.Length + 2
                                            stra &= " "
                                        Next
                                        ' As in gyou2, the closing & stays at the front of st so
                                        ' the end-of-pass Remove discards it.
                                        st = st.Remove(0, x) & stra
                                        g3.DrawString("√", fonttype1, Brushes.Black, xx + px + 3, yy)
                                        g3.DrawString(str, fonttype1, Brushes.Black, xx + px + 3 + 19, yy)
                                        px += str.Length * 16 + 24
                                        sj1 += str.Length + 1
                                        g3.DrawLine(pen1b, xx + px - str.Length * 16, yy + 1, xx + px, yy + 1)
                                    Else
                                        If Strings.Left(st, 1) = "@" Then   '何乗
                                            st = st.Remove(0, 1) & "   "
                                            x = st.IndexOf("@")
                                            str = Strings.Left(st, x)
                                            stra = ""
                                            For j As Integer = 1 To str.Length + 2
                                                stra &= " "
                                            Next
                                            st = st.Remove(0, x) & stra
                                            g3.DrawString(str, fonttype1, Brushes.Black, xx + px + 3, yy)
                                            ' "@10@" advances 32 px and adds 2 units.
                                            px += str.Length * 16
                                            sj1 += str.Length
                                        Else
                                            If Strings.Left(st, 1) = "¢" Then   'なく
                                                st = st.Remove(0, 1) & "   "
                                                x = st.IndexOf("¢")
                                                str = Strings.Left(st, x)
                                                stra = ""
                                                For j As Integer = 1 To str.Length + 2
                                                    stra &= " "
                                                Next
                                                st = st.Remove(0, x) & stra
                                                g3.DrawString(str, fonttype1, Brushes.Black, xx + px + 3, yy)
                                                px += str.Length * 16
                                                sj1 += str.Length
                                                ' The arc sits at yy - 2, 24 by 10 px, centred on
                                                ' the enclosed text as in gyou2.
                                                g3.DrawArc(pen1b, xx + px - str.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                If Strings.Left(st, 1) = "Æ" Then   '+-
                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + px + 3, yy - 2)
                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + px + 3, yy + 8)
                                                    px += 17
                                                    sj1 += 1
                                                Else
                                                    If Strings.Left(st, 1) = "^" Then   'OK2乗わかりづらい
                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy)
                                                        px += 12
                                                        sj1 += 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ò" Then   '上に2乗
                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                            px += 12
                                                            sj1 += 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ó" Then   '上に3乗
                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                                px += 12
                                                                sj1 += 1
                                                            Else
                                                                If Strings.Left(st, 1) = "#" Then   '分数
                                                                    ' For "#2/3#", hi = "2" and mi = "3". The lengths
                                                                    ' are equal, so it goes to the second branch with x3
                                                                    ' = 0.
                                                                    st = st.Remove(0, 1) & "  "
                                                                    x = st.IndexOf("/")
                                                                    hi = Strings.Left(st, x)
                                                                    st = st.Remove(0, x + 1) & "                   　  "
                                                                    x = st.IndexOf("#")
                                                                    mi = Strings.Left(st, x)
                                                                    st = st.Remove(0, x) & "                    　 "
                                                                    px += 2
                                                                    If hi = "0" Then
                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + px, yy)
                                                                        px += 15
                                                                        sj1 += 1
                                                                    Else
                                                                        ' A denominator of exactly "1" prints the numerator
                                                                        ' inline at 15 px per character.
                                                                        If mi = "1" Then
                                                                            g3.DrawString(hi, fonttype1, Brushes.Black, xx + px, yy)
                                                                            px += hi.Length * 15
                                                                            sj1 += hi.ToString.Length
                                                                        Else
                                                                            If hi.ToString.Length < mi.ToString.Length Then 'hi < mi
                                                                                x3 = (mi.ToString.Length - hi.ToString.Length) * 7
                                                                                x2 = xx + px + 5
                                                                                blk = 0
                                                                                x4 = 0
                                                                                x0 = 0
                                                                                ss1 = 0
                                                                                kagi = 0
                                                                                For j As Integer = 0 To hi.Length - 1
                                                                                    If hi.Substring(j, 1) = "√" Then 'hi
                                                                                        ' The √ and the later numerator glyphs are drawn at
                                                                                        ' x2 + x3, centred over the longer denominator.
                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, x2 + x3, yy - 12)
                                                                                        x4 = x2 + 15 + 5
                                                                                        x2 += 15 + 2
                                                                                        blk = 6
                                                                                        ss1 = 2
                                                                                    Else
                                                                                        If hi.Substring(j, 1) = "Æ" Then

                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, x2 + x3, yy - 14)
                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, x2 + x3, yy - 4)
                                                                                            x2 += 14

                                                                                        Else
                                                                                            If hi.Substring(j, 1) = "^" Then
                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, x2 + x3 + 4, yy - 12)
                                                                                                x2 += 10
                                                                                            Else
                                                                                                If hi.Substring(j, 1) >= "a" And hi.Substring(j, 1) <= "z" Then
                                                                                                    g3.DrawString(hi.Substring(j, 1), fonttype3, Brushes.Black, x2 + x3, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(hi.Substring(j, 1), fonttype1, Brushes.Black, x2 + x3, yy - 12)
                                                                                                End If
                                                                                                x2 += 14
                                                                                            End If
                                                                                        End If
                                                                                        If blk = 6 Then
                                                                                            If hi.Substring(j, 1) = "+" Or hi.Substring(j, 1) = "-" Then
                                                                                                kagi = x2 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                For j As Integer = 0 To mi.Length - 1
                                                                                    If mi.Substring(j, 1) >= "a" And mi.Substring(j, 1) <= "z" Then
                                                                                        g3.DrawString(mi.Substring(j, 1), fonttype3, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        If mi.Substring(j, 1) = "^" Then
                                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12 + 2)
                                                                                        Else
                                                                                            ' With no hantei flag, every denominator character
                                                                                            ' other than letters and ^ lands on the yy + 11 row.
                                                                                            g3.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + 15 * j, 23 + yy - 12)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' For "#1/123#", x3 = 14 and suuji = 44. The bar
                                                                                ' runs from px + 5 to px + 57, and px advances 56.
                                                                                suuji = mi.ToString.Length * 13 + 5
                                                                                g3.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + suuji + 13, 25 + yy - 12)
                                                                                px += suuji + 7 + 5
                                                                                sj1 += mi.ToString.Length + 1
                                                                            Else 'hi > mi
                                                                                ' Equal lengths also land here, with x3 = 0.
                                                                                x3 = (hi.ToString.Length - mi.ToString.Length) * 7
                                                                                x2 = xx + px + 5
                                                                                blk = 0
                                                                                x4 = 0
                                                                                x0 = 0
                                                                                ss1 = 0
                                                                                kagi = 0
                                                                                For j As Integer = 0 To hi.Length - 1
                                                                                    If hi.Substring(j, 1) = "√" Then 'hi
                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, x2, yy - 12)
                                                                                        x4 = x2 + 15 + 5
                                                                                        x2 += 15 + 2
                                                                                        blk = 6
                                                                                        ss1 = 2
                                                                                    Else
                                                                                        If hi.Substring(j, 1) = "Æ" Then

                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, x2, yy - 14)
                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, x2, yy - 4)
                                                                                            x2 += 14

                                                                                        Else
                                                                                            If hi.Substring(j, 1) = "^" Then
                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, x2 + 4, yy - 12)
                                                                                                x2 += 10
                                                                                            Else
                                                                                                If hi.Substring(j, 1) >= "a" And hi.Substring(j, 1) <= "z" Then
                                                                                                    g3.DrawString(hi.Substring(j, 1), fonttype3, Brushes.Black, x2, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(hi.Substring(j, 1), fonttype1, Brushes.Black, x2, yy - 12)
                                                                                                End If
                                                                                                x2 += 14
                                                                                            End If
                                                                                        End If
                                                                                        If blk = 6 Then
                                                                                            If hi.Substring(j, 1) = "+" Or hi.Substring(j, 1) = "-" Then
                                                                                                kagi = x2 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' For hi = "√5" over "2" starting at S, x4 = S + 20
                                                                                ' and x2 ends at S + 31. No sign follows, so kagi
                                                                                ' stays 0 and the line runs to x0 = S + 36.
                                                                                If blk = 6 Then
                                                                                    x0 = x2 + 5
                                                                                    If x0 > kagi And kagi > 0 Then
                                                                                        g3.DrawLine(pen1b, x4, yy - 11, kagi, yy - 11)
                                                                                    Else
                                                                                        g3.DrawLine(pen1b, x4, yy - 11, x0, yy - 11)
                                                                                    End If
                                                                                End If
                                                                                For j As Integer = 0 To mi.Length - 1
                                                                                    If mi.Substring(j, 1) >= "a" And mi.Substring(j, 1) <= "z" Then
                                                                                        ' In that example, x3 = 7 and ss1 = 2, so the
                                                                                        ' denominator starts at px + 14.
                                                                                        g3.DrawString(mi.Substring(j, 1), fonttype3, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        If mi.Substring(j, 1) = "^" Then
                                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12 + 2)
                                                                                        Else
                                                                                            g3.DrawString(mi.Substring(j, 1), fonttype1, Brushes.Black, xx + px + 5 + x3 + ss1 + 15 * j, 23 + yy - 12)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' For "√5" over "2", suuji = 33. The bar runs from
                                                                                ' px + 5 to px + 46, and px advances 46.
                                                                                suuji = hi.ToString.Length * 14 + 5
                                                                                g3.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + suuji + 7 + blk, 25 + yy - 12)
                                                                                px += suuji + 7 + 5 + blk - 5
                                                                                ' As in gyou2, the count is the numerator length
                                                                                ' plus one.
                                                                                sj1 += hi.ToString.Length + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Else
                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + px, yy)
                                                                    ' The Length and LenB test works as in gyou2: 14 px
                                                                    ' and one unit for single-byte text, 28 px and two
                                                                    ' units otherwise.
                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                        px += 14
                                                                        sj1 += 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "°" Then
                                                                            px += 12
                                                                        Else
                                                                            px += 28
                                                                        End If
                                                                        sj1 += 2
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
            ' With su = 10, a line on img3 breaks at 20 units or once px passes 270. Glyphs placed
            ' beyond x = 300 fall outside img3 and are clipped.
            If sj1 >= su * 2 Or px > 27 * su Then
                ' The next character is checked for the same four punctuation marks as in gyou2,
                ' and a match is drawn on the old row.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + px, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                ss1 = px   '終段
                sj1 = 0     '文字数
                ' Row tops fall at 12, 52, … 572 for a call starting at yy = 0, so 15 rows fit
                ' within img3's 600 px height.
                yy = yy + hs '次段
                px = 0
            End If
            ' As in gyou2, st must still hold a character here, and the token padding keeps it
            ' filled.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch objects are released. g3 and img3 persist, so later calls draw over
        ' what this one left.
        g44.Dispose() : img44.Dispose()
    End Sub

End Class
