Imports System.Drawing.Printing
''' <summary>
''' Draws the whole worksheet at full size into img during Load, shows a reduced copy in PictureBox1
''' and prints img itself. All problem data is copied from Form45 on load, so Form45 must hold it
''' before this form is shown.
''' </summary>
Public Class Form47
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Same size as PictureBox1. img is reduced into it at 610×908, a scale of about 0.469 on both
    ''' axes (610/1300 and 908/1935), so the preview keeps the page's proportions.
    ''' </summary>
    Public canvas As New Bitmap(610, 908)
    ''' <summary>
    ''' gc is created together with the form and stays bound to canvas for the form's lifetime. The
    ''' last drawing step in Load uses it to paint the reduced page. Whatever gc last painted onto
    ''' canvas is what PictureBox1 displays and what the clipboard handler copies.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Full-resolution page: two columns of 15 problems, the left one starting at x = 36 to 50 and
    ''' the right one at x = 686, with a divider at x = 650.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1300, 1935)
    ''' <summary>
    ''' Every draw onto img goes through g. That covers gyou2, gkakko, and the fills and rules in
    ''' Load, and both the printed page and the preview are taken from img. Field initializers run
    ''' before Load, so g already exists when Load starts drawing.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of gyou23 and kakko.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    ''' <summary>
    ''' g3 is the Graphics for img3. kakko and gyou23 draw through it, so their output lands in this
    ''' 300×600 bitmap and not on img.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As Bitmap = New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt, fntt and fntcc are the regular set that Load assigns to fonttype1, fonttype2 and
    ''' fonttype3 when RadioButton1 on Form45 is not checked. Font sizes are in points, so the pixel
    ''' height of the text on img depends on the bitmap's resolution. gyou2, by contrast, advances
    ''' by fixed pixel counts that never measure the text.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the fixed face for the brace in kakko and gkakko. It does not follow the bold or
    ''' regular choice that Load makes for fonttype1 to fonttype3.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    ''' <summary>
    ''' fntb, fnttb and fntccb make up the bold set: main text, small exponent digits and italic
    ''' letters, in that order.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b, 1 px black, draws every fraction bar, root overline, arc and rule on the page,
    ''' whether the call comes from gyou2, gyou23 or Load.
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
    ''' Filled at indices 1 to 100 in Load; index 0 stays Nothing. The layout reads mondai up to
    ''' index 90 and za and monkotas up to index 60.
    ''' </summary>
    Public monkota(100) As String
    ''' <summary>
    ''' monkotas holds answer text. In the two-line layout Load appends it after "    =". In the
    ''' inline layout it follows " =", and in the two-block layout it goes under each rule after a
    ''' leading space.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai is declared with slots 0 to 121, but Load copies only slots 1 to 100, so slots 101 to
    ''' 121 stay Nothing. The layout reads mondai(i), mondai(i + 30) and mondai(i + 60) for i from 1
    ''' to 30.
    ''' </summary>
    Public mondai(121) As String
    ''' <summary>
    ''' Load only compares monnum with 10. Any other value, including the Integer default of 0,
    ''' keeps the first-pass layout without the inline redraw.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 is the main text font, fonttype2 the small exponent font and fonttype3 the italic
    ''' letter font. They are set at the start of Load and must be set before gyou2 or gyou23 runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    ''' <summary>
    ''' za decides the layout of each row. A row switches to two side-by-side blocks when either
    ''' za(i) or za(i + 30) is non-empty. Slots Form45 never filled are Nothing, and VB's = operator
    ''' treats Nothing as equal to "", so they count as empty.
    ''' </summary>
    Public za(100) As String

    ''' <summary>
    ''' Returns the Shift_JIS byte count, 1 for ASCII and 2 for full-width characters, which decides
    ''' how wide a character is laid out. Shift_JIS is available by name on .NET Framework; on .NET
    ''' Core and later, GetEncoding throws until CodePagesEncodingProvider is registered.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up again on every call, and gyou2 and gyou23 call this once for
        ' each plain character they draw. For a single character, a result equal to its Length
        ' means one byte per character, which selects the 14 px advance.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
ByVal iLength As Integer) As String
        ' For "abcdef" and iLength 3, Substring(3) returns "def". When iLength equals the length,
        ' Substring(0) returns the whole string through this first branch.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String,
ByVal iLength As Integer) As String
        ' For "abcdef" and iLength 2 this returns "ab", and iLength 0 returns an empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints img through a fresh PrintDocument on each click. The print dialog and the page setup
    ''' dialog both edit that same document before Print is called.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new PrintDocument per click means the AddHandler below attaches pd_PrintPage exactly
        ' once to each job. Repeated clicks therefore never make one job draw the page twice.
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage '印刷ページイベントをハンドル
        Dim dlg As New PrintDialog()  'プリントダイアログ生成
        ' Assigning Document lets the printer picked in the dialog go into pd's PrinterSettings,
        ' which pd.Print then uses.
        dlg.Document = pd

        Dim dlg2 As New PageSetupDialog()  'ページ設定ダイアログ生成
        dlg2.Document = pd
        ' PageSettings margins are in hundredths of an inch, so 150 means 1.5 inches on each side.
        ' Document is assigned first, which makes PageSettings the document's DefaultPageSettings,
        ' and e.MarginBounds reads the margins from there.
        dlg2.PageSettings.Margins.Top = 150
        dlg2.PageSettings.Margins.Bottom = 150
        dlg2.PageSettings.Margins.Right = 150
        dlg2.PageSettings.Margins.Left = 150

        ' The print dialog comes first and the page setup second, where the margins can still be
        ' changed. Cancelling either dialog prints nothing.
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Both dialogs must return OK before anything prints. Calling ShowDialog without
            ' parentheses is still a method call in VB, so this second dialog opens only after the
            ' first closes with OK.
            If dlg2.ShowDialog = DialogResult.OK Then
                '印刷
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' PrintDocument raises this event once per page while Print runs. MarginBounds is in
    ''' hundredths of an inch, like the margins set in Button1_Click. On a portrait Letter page (850
    ''' × 1100) with margins of 150, the bounds are 550 × 800, a width-to-height ratio of 0.6875
    ''' against img's 1300/1935 ≈ 0.672. The printed sheet is therefore stretched slightly wider
    ''' than it was drawn.
    ''' </summary>
    Private Sub pd_PrintPage(
        ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' img is stretched to fill the margin rectangle, so its 1300:1935 proportions are kept
        ' only when the margin bounds happen to share them.
        Dim bounds As Rectangle = e.MarginBounds
        'イメージ印刷
        e.Graphics.DrawImage(img, bounds)
        ' The whole worksheet is one image, so the job always ends after this page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" in fntc into a 30×60 white bitmap, then stretches it onto img3 at 10 px left and
    ''' 13 px above (xx, yy). bai is the drawn height in px, so bai = 120 doubles the 60 px source.
    ''' The white background is copied as an opaque block.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' Each call makes its own 30×60 scratch bitmap, so nothing left from an earlier brace is
        ' carried over. The bitmap is filled white next because a new Bitmap starts transparent.
        Dim img5 As Bitmap = New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The width is fixed at 30 and only the height follows bai. For xx = 100, yy = 200 and bai
        ' = 120, the stamp covers x 90 to 120 and y 187 to 307 on img3, with the glyph stretched
        ' to twice its height.
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        ' The Graphics is disposed before the bitmap it was created from, and both are released on
        ' every call, so repeated calls do not accumulate GDI+ objects.
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but drawn onto img through g.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' Only the target differs from kakko. The opaque white 30×bai block lands on img, so it
        ' covers whatever was already drawn there, including rules drawn earlier in Load.
        Dim img5 As Bitmap = New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out st starting at (xx, yy) on img through g, reading one character or token per pass.
    ''' Each kind of character advances x by a fixed number of pixels, since nothing is measured. su
    ''' sets the line width, and fonttype1 to fonttype3 must already be set. Rendering depends on
    ''' the markup characters being exact, and a malformed &amp;, @, ¢ or # token throws from
    ''' Strings.Left.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String,
                ByVal su As Integer)
        Dim moji As String
        Dim moji2 As String
        ' The 50×100 scratch bitmap is shared by all bracket glyphs in this call. Each bracket
        ' refills it white before drawing, and it is disposed at the end of the method.
        Dim img5 As Bitmap = New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        ' cflag starts False on every call. Once set by Þ, ß or á, it stays set through the rest
        ' of the string, including later fraction tokens, until a Ý clears it.
        Dim cflag As Boolean = False
        Dim x As Integer
        Dim y As Integer
        ' point3 is the running pen position inside a fraction's numerator. Unlike x, it is an
        ' absolute coordinate on img that already includes xx.
        Dim point3 As Integer
        Dim point4 As Integer
        ' t1x is 0, or 6 once a √ has been seen in the numerator. The operator search and the bar
        ' widening both test it.
        Dim t1x As Integer
        Dim t1y As Integer
        ' t12 counts the characters from the first √ to the end of the numerator, √ included. For
        ' a numerator of "√3" or "2√3" it is 2, and it sets the overline length in the
        ' shorter-numerator branch.
        Dim t12 As Integer
        ' t2y holds an x coordinate: the left end of the root overline, 20 px right of where the √
        ' was drawn.
        Dim t2y As Integer
        Dim t3y As Integer
        ' t12x is the absolute x just after a numerator √ in the shorter-numerator branch. The
        ' overline starts there, shifted by sx.
        Dim t12x As Integer
        ' ensan is 0 until a "+" or "-" follows a √ in the numerator. After that it holds the x
        ' where the root overline must stop.
        Dim ensan As Integer
        ' i1x first holds the index of "/" and then the index of the closing "#". Each index is
        ' taken right after the text in front of it has been removed from st.
        Dim i1x As Integer

        Dim t As String
        Dim target As String
        ' sx is the centring shift of 7 px per character of length difference between numerator
        ' and denominator.
        Dim sx As Integer
        Dim gyou As Integer
        ' Each wrap moves down by gyou, 40 px. Load spaces rows 121 px apart, so a row has room
        ' for its first line and two wrapped lines (offsets 0, 40 and 80) before the next row's
        ' top.
        gyou = 40

        ' All offsets below are relative to yy + 12. Plain text lands 12 px below the caller's y,
        ' and a fraction's numerator sits exactly at the caller's y.
        yy = 12 + yy
        ' x is a pixel offset from xx, and y counts half-width units for the wrap test. Both start
        ' at zero on each call and are reset again at every line break.
        x = 0
        y = 0

        Dim len As Integer
        ' len is fixed here, so the number of passes equals the original length even though st is
        ' rewritten inside the loop.
        len = st.Length
        ' The loop runs once per character of the original string and removes one character per
        ' pass at the end. The tokens &…&, @…@, ¢…¢ and #…/…# consume several characters in one
        ' pass, so each one pads st with spaces. Without that padding st would run empty before
        ' the loop ends, and Remove(0, 1) would throw ArgumentOutOfRangeException. The spare
        ' spaces are drawn as blanks at the end of the line.
        For i As Integer = 1 To len
            ' Þ and Ý draw nothing and advance nothing. They set or clear cflag, which draws later
            ' plain denominator characters 4 px lower (yy - 8 instead of yy - 12) until it is
            ' cleared.
            If Strings.Left(st, 1) = "Þ" Then
                cflag = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    cflag = False
                Else
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        ' Lower-case letters use the italic fonttype3, 4 px higher than plain
                        ' text. They advance 22 px for m and w and 15 px for every other letter.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If
                        ' y grows by only one unit even for the 22 px letters m and w, so a line
                        ' full of them reaches the 27 * su pixel limit before the su * 2 unit
                        ' limit.
                        y = y + 1
                    Else
                        If Strings.Left(st, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                            x = x + 12
                            y = y + 1
                        Else
                            If Strings.Left(st, 1) = "¡" Then
                                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                                x = x + 12
                                y = y + 1
                            Else
                                ' Brackets are drawn into the 50×100 scratch bitmap and stretched
                                ' to 50×200, so they come out twice as tall and span a stacked
                                ' fraction. The scratch bitmap is filled white first because it is
                                ' reused. That white background is copied too, so each bracket
                                ' stamps an opaque 50×200 block onto img and erases anything drawn
                                ' there earlier. Only the 11 or 12 px advance is reserved for it;
                                ' later text draws over the rest of the block.
                                If Strings.Left(st, 1) = "Í" Then
                                    g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    ' The glyph is drawn at x = -7 inside the scratch bitmap, and
                                    ' the bitmap is stamped at xx + x + 5 with its width
                                    ' unchanged. The glyph origin therefore lands 2 px left of x.
                                    ' The stamp's top is at yy - 12, and the doubled height starts
                                    ' there.
                                    g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                    g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                                    ' An opening bracket advances only 11 px and a closing one 12
                                    ' px, far less than the 50 px block it stamps.
                                    x = x + 11
                                    y = y + 1
                                Else
                                    If Strings.Left(st, 1) = "Ì" Then
                                        g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                        ' A closing bracket is drawn at -4 and stamped at +3, so
                                        ' its glyph origin lands 1 px left of x, and x then
                                        ' advances 12 px.
                                        g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                                        x = x + 14 - 5 + 3
                                        y = y + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ú" Then
                                            g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            ' Braces reuse the bracket offsets: { takes the
                                            ' opening pair (-7, +5) and } the closing pair (-4,
                                            ' +3). Both are stretched to 200 px tall in the same
                                            ' way.
                                            g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                            g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                                            x = x + 11
                                            y = y + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ù" Then
                                                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                                                x = x + 14 - 5 + 3
                                                y = y + 1
                                            Else
                                                If Strings.Left(st, 1) = "&" Then

                                                    ' Expected form is &text&; the enclosed text goes
                                                    ' under the root sign. If the closing & is missing,
                                                    ' IndexOf returns -1 and Strings.Left throws. The
                                                    ' three spaces here, plus t.Length + 2 more below,
                                                    ' at least replace the characters this token
                                                    ' consumes.
                                                    st = st.Remove(0, 1) & "   "
                                                    ' Trace for st = "&3&+1", so len = 5. Removing the
                                                    ' opening & and padding gives "3&+1   ". t1y = 1, so
                                                    ' t = "3".
                                                    t1y = st.IndexOf("&")
                                                    t = Strings.Left(st, t1y)
                                                    target = ""
                                                    For ii As Integer = 1 To t.Length + 2
                                                        target = target & " "
                                                    Next
                                                    ' Remove(0, t1y) keeps the closing & at the front,
                                                    ' and the Remove at the end of this pass drops it.
                                                    ' In the trace st becomes "&+1      " and then "+1
                                                    ' ", which leaves four passes for "+", "1" and two
                                                    ' spaces.
                                                    st = st.Remove(0, t1y) & target

                                                    ' For t = "3", the √ is drawn at x + 3 and the
                                                    ' radicand 19 px after it. x then advances 1 * 16 +
                                                    ' 24 = 40, and the overline at yy + 1 covers the
                                                    ' last 16 px of that advance.
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 3, yy)
                                                    g.DrawString(t, fonttype1, Brushes.Black, xx + x + 3 + 19, yy)
                                                    x = x + t.Length * 16 + 24
                                                    ' The root sign counts as one unit and each radicand
                                                    ' character as one more. "3" therefore adds 2 to y,
                                                    ' while x grows by 40 px.
                                                    y = y + t.Length + 1
                                                    g.DrawLine(pen1b, xx + x - t.Length * 16, yy + 1, xx + x, yy + 1)

                                                Else
                                                    If Strings.Left(st, 1) = "@" Then

                                                        ' Same delimiting as the root token. The enclosed
                                                        ' text is drawn as one string with no sign, and x
                                                        ' advances 16 px per character.
                                                        st = st.Remove(0, 1) & "   "
                                                        t1y = st.IndexOf("@")
                                                        t = Strings.Left(st, t1y)
                                                        target = ""
                                                        For ii As Integer = 1 To t.Length + 2
                                                            target = target & " "
                                                        Next
                                                        st = st.Remove(0, t1y) & target

                                                        g.DrawString(t, fonttype1, Brushes.Black, xx + x + 3, yy)
                                                        ' Inside @…@ every character advances a flat 16 px
                                                        ' and one unit. The plain branch instead picks 14 or
                                                        ' 28 px per character from its byte count.
                                                        x = x + t.Length * 16
                                                        y = y + t.Length

                                                    Else
                                                        If Strings.Left(st, 1) = "¢" Then

                                                            ' ¢text¢ draws the text and then a 24×10 arc
                                                            ' starting at 185° and sweeping 170°, so only its
                                                            ' upper half appears.
                                                            st = st.Remove(0, 1) & "   "
                                                            t1y = st.IndexOf("¢")
                                                            t = Strings.Left(st, t1y)
                                                            target = ""
                                                            For ii As Integer = 1 To t.Length + 2
                                                                target = target & " "
                                                            Next
                                                            st = st.Remove(0, t1y) & target

                                                            g.DrawString(t, fonttype1, Brushes.Black, xx + x + 3, yy)
                                                            x = x + t.Length * 16
                                                            y = y + t.Length
                                                            ' The arc is placed from the advanced x. For t =
                                                            ' "AB" starting at x = 0, the text is drawn from x =
                                                            ' 3, x becomes 32, and the arc spans x = 8 to 32
                                                            ' with its top at yy - 2.
                                                            g.DrawArc(pen1b, xx + x - t.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                                                        Else
                                                            ' Draws "+" with "-" 10 px below it as one stacked
                                                            ' sign, advancing 17 px.
                                                            If Strings.Left(st, 1) = "Æ" Then
                                                                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                                                                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                                                                x = x + 17
                                                                y = y + 1
                                                            Else
                                                                ' "^", "~" and "¡" draw the digits 2, 3 and 4 in the
                                                                ' smaller fonttype2 at the text's own top, while "Ò"
                                                                ' and "Ó" draw 2 and 3 twelve px higher. Each
                                                                ' advances 12 px and counts as one unit.
                                                                If Strings.Left(st, 1) = "^" Then
                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                                                                    x = x + 12
                                                                    y = y + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "Ò" Then
                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                                                                        x = x + 12
                                                                        y = y + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ó" Then
                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                                                                            x = x + 12
                                                                            y = y + 1
                                                                        Else
                                                                            ' Fraction token in the form
                                                                            ' #numerator/denominator#. A numerator of "0" prints
                                                                            ' a single 0, and a denominator of "1" prints the
                                                                            ' numerator inline. Otherwise the numerator sits at
                                                                            ' the caller's y, the denominator 23 px lower and
                                                                            ' the bar 25 px lower. If the token has no "/" or no
                                                                            ' closing #, IndexOf returns -1 and Strings.Left
                                                                            ' throws.
                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                ' Trace for st = "#2/3#+1". Removing the # and
                                                                                ' padding gives "2/3#+1  ". i1x = 1, so moji = "2".
                                                                                st = st.Remove(0, 1) & "  "
                                                                                i1x = st.IndexOf("/")
                                                                                moji = Strings.Left(st, i1x)
                                                                                ' After the numerator and "/" are removed, st starts
                                                                                ' "3#+1". i1x is then 1, so moji2 = "3", and
                                                                                ' Remove(0, 1) leaves the closing # at the front for
                                                                                ' the Remove at the end of the pass. Each step pads
                                                                                ' st with more characters than it consumes.
                                                                                st = st.Remove(0, i1x + 1) & "                   　  "
                                                                                i1x = st.IndexOf("#")
                                                                                moji2 = Strings.Left(st, i1x)
                                                                                st = st.Remove(0, i1x) & "                    　 "
                                                                                ' Every fraction, including the "0" and
                                                                                ' denominator-"1" cases, gets a 2 px gap before it,
                                                                                ' so the true advance of "#2/3#" is 28 px.
                                                                                x = x + 2
                                                                                ' A numerator of "0" ignores the denominator
                                                                                ' entirely. It is drawn on the text line like a
                                                                                ' plain digit, advancing 15 px and one unit.
                                                                                If moji = "0" Then
                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                                                                                    x = x + 15
                                                                                    y = y + 1
                                                                                Else
                                                                                    ' The numerator is drawn as one string with
                                                                                    ' fonttype1, so markup characters inside it such as
                                                                                    ' ^ or √ are printed as they are. Each character
                                                                                    ' advances 15 px.
                                                                                    If moji2 = "1" Then
                                                                                        g.DrawString(moji, fonttype1, Brushes.Black, xx + x, yy)
                                                                                        x = x + moji.Length * 15
                                                                                        y = y + moji.ToString.Length
                                                                                    Else
                                                                                        If moji.ToString.Length < moji2.ToString.Length Then
                                                                                            ' The shorter part is shifted right by 7 px per
                                                                                            ' missing character, which is half of a 14 px cell,
                                                                                            ' so that it is centred. For "#1/12#", sx = 7, t3y =
                                                                                            ' 2 * 13 + 5 = 31, the bar runs from x + 5 to x +
                                                                                            ' 44, and x advances 43.
                                                                                            sx = (moji2.ToString.Length - moji.ToString.Length) * 7
                                                                                            ' point3 starts 5 px right of the gap, and in this
                                                                                            ' branch every numerator glyph is shifted by sx so
                                                                                            ' that it is centred over the longer denominator.
                                                                                            point3 = xx + x + 5
                                                                                            t1x = 0
                                                                                            t2y = 0
                                                                                            t3y = 0
                                                                                            point4 = 0
                                                                                            ensan = 0
                                                                                            For i3 As Integer = 0 To moji.Length - 1
                                                                                                If moji.Substring(i3, 1) = "√" Then
                                                                                                    ' The √ sits at the numerator's top (yy - 12), and
                                                                                                    ' the characters after it begin 17 px later. point4
                                                                                                    ' is set here but is not read by this branch's
                                                                                                    ' denominator loop.
                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, point3 + sx, yy - 12)
                                                                                                    t2y = point3 + 15 + 5
                                                                                                    point3 = point3 + 15 + 2
                                                                                                    t1x = 6
                                                                                                    point4 = 2
                                                                                                    t12x = point3
                                                                                                    ' IndexOf finds the first √, so with two roots in
                                                                                                    ' one numerator, t12 and the overline follow the
                                                                                                    ' first one while t12x follows the last.
                                                                                                    t12 = moji.Length - moji.IndexOf("√")
                                                                                                Else
                                                                                                    ' The stacked ± in a numerator puts "+" at yy - 14
                                                                                                    ' and "-" at yy - 4, 10 px apart, in one 14 px cell.
                                                                                                    If moji.Substring(i3, 1) = "Æ" Then
                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, point3 + sx, yy - 14)
                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, point3 + sx, yy - 4)
                                                                                                        point3 = point3 + 14
                                                                                                    Else
                                                                                                        If moji.Substring(i3, 1) = "^" Then
                                                                                                            ' A ^ in the numerator draws a small 2, 4 px into
                                                                                                            ' its cell, and advances only 10 px.
                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, point3 + sx + 4, yy - 12)
                                                                                                            point3 = point3 + 10
                                                                                                        Else
                                                                                                            If moji.Substring(i3, 1) >= "a" And moji.Substring(i3, 1) <= "z" Then
                                                                                                                ' Italic letters sit 3 px higher than digits in the
                                                                                                                ' numerator (yy - 15 against yy - 12), and both
                                                                                                                ' advance 14 px.
                                                                                                                g.DrawString(moji.Substring(i3, 1), fonttype3, Brushes.Black, point3 + sx, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g.DrawString(moji.Substring(i3, 1), fonttype1, Brushes.Black, point3 + sx, yy - 12)
                                                                                                            End If
                                                                                                            point3 = point3 + 14
                                                                                                        End If
                                                                                                    End If
                                                                                                End If

                                                                                                ' After a √, ensan keeps the position of the last
                                                                                                ' "+" or "-". Because point3 has already moved 14 px
                                                                                                ' past the operator, ensan is the operator's left
                                                                                                ' edge plus 5.
                                                                                                If t1x = 6 Then
                                                                                                    If moji.Substring(i3, 1) = "+" Or moji.Substring(i3, 1) = "-" Then
                                                                                                        ensan = point3 + 5 - 14
                                                                                                    End If
                                                                                                End If
                                                                                            Next
                                                                                            If moji.IndexOf("√") >= 0 Then
                                                                                                ' For "#√3/123#", sx = 7 and t12 = 2. With P = xx +
                                                                                                ' x + 5, the √ sits at P + 7 and the 3 at P + 24.
                                                                                                ' The overline runs at yy - 11 from P + 24 to P + 24
                                                                                                ' + 15 * 2 - 7 = P + 47.
                                                                                                g.DrawLine(pen1b, t12x + sx, yy - 11, t12x + sx + 15 * t12 - 7, yy - 11)
                                                                                            End If
                                                                                            ' Denominator characters sit on a 15 px grid
                                                                                            ' starting 5 px right of x. They are not shifted in
                                                                                            ' this branch because the numerator is the shorter
                                                                                            ' part.
                                                                                            For i3 As Integer = 0 To moji2.Length - 1
                                                                                                If moji2.Substring(i3, 1) >= "a" And moji2.Substring(i3, 1) <= "z" Then
                                                                                                    ' Denominator characters are placed by index on a
                                                                                                    ' fixed 15 px grid, not by a running position. Any
                                                                                                    ' character, including a ^ or √ marker, takes a full
                                                                                                    ' cell. Plain denominator text starts 23 px below
                                                                                                    ' the numerator's top.
                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    If moji2.Substring(i3, 1) = "^" Then
                                                                                                        ' A ^ in the denominator draws a small 2 two px
                                                                                                        ' lower than a plain denominator digit, in its own
                                                                                                        ' 15 px cell.
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12 + 2)
                                                                                                    Else
                                                                                                        ' ß and á draw a √ in the denominator with a 10 or
                                                                                                        ' 25 px overline. They also set cflag, so the
                                                                                                        ' denominator characters after them are drawn 4 px
                                                                                                        ' lower.
                                                                                                        If moji2.Substring(i3, 1) = "ß" Then
                                                                                                            ' For ß at index 0, the √ is drawn at xx + x + 5, 4
                                                                                                            ' px lower than plain denominator text. A 10 px
                                                                                                            ' overline runs from xx + x + 30 to xx + x + 40 at
                                                                                                            ' yy + 16. With á the overline is 25 px and ends at
                                                                                                            ' xx + x + 55.
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 8)
                                                                                                            cflag = True
                                                                                                            g.DrawLine(pen1b, xx + x + 15 + 15 * (i3 + 1), 25 + yy - 9, xx + x + 15 + 15 * (i3 + 1) + 10, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If moji2.Substring(i3, 1) = "á" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 8)
                                                                                                                cflag = True
                                                                                                                g.DrawLine(pen1b, xx + x + 15 + 15 * (i3 + 1), 25 + yy - 9, xx + x + 15 + 15 * (i3 + 1) + 25, 25 + yy - 9)
                                                                                                            Else
                                                                                                                ' With cflag set, plain denominator characters drop
                                                                                                                ' from yy + 11 to yy + 15, the same height as the √
                                                                                                                ' drawn by ß or á.
                                                                                                                If cflag = False Then
                                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12)
                                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12)
                                                                                                                Else
                                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 8)
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Next
                                                                                            t3y = moji2.ToString.Length * 13 + 5
                                                                                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + t3y + 13, 25 + yy - 12)
                                                                                            x = x + t3y + 7 + 5
                                                                                            ' The fraction counts as its denominator's length
                                                                                            ' plus one unit toward the su * 2 limit.
                                                                                            y = y + moji2.ToString.Length + 1
                                                                                        Else
                                                                                            ' The numerator is at least as long as the
                                                                                            ' denominator, so the denominator is the part moved
                                                                                            ' right by sx. For "#2/3#", sx = 0 and t3y = 1 * 14
                                                                                            ' + 5 = 19, so the bar runs from x + 5 to x + 26 and
                                                                                            ' x advances 26.
                                                                                            sx = (moji.ToString.Length - moji2.ToString.Length) * 7
                                                                                            point3 = xx + x + 5
                                                                                            t1x = 0
                                                                                            t2y = 0
                                                                                            t3y = 0
                                                                                            point4 = 0
                                                                                            ensan = 0
                                                                                            For i3 As Integer = 0 To moji.Length - 1
                                                                                                If moji.Substring(i3, 1) = "√" Then
                                                                                                    ' The numerator is the longer part here, so its
                                                                                                    ' glyphs are not shifted. Only the denominator moves
                                                                                                    ' right by sx.
                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, point3, yy - 12)
                                                                                                    t2y = point3 + 15 + 5
                                                                                                    point3 = point3 + 15 + 2
                                                                                                    ' When the numerator holds a root, t1x = 6 widens
                                                                                                    ' both the bar and the advance by 6 px, and point4 =
                                                                                                    ' 2 moves the denominator 2 px right.
                                                                                                    t1x = 6
                                                                                                    point4 = 2
                                                                                                Else
                                                                                                    If moji.Substring(i3, 1) = "Æ" Then
                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, point3, yy - 14)
                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, point3, yy - 4)
                                                                                                        point3 = point3 + 14
                                                                                                    Else
                                                                                                        If moji.Substring(i3, 1) = "^" Then
                                                                                                            ' As in the other branch, a ^ advances only 10 px.
                                                                                                            ' The bar width below is still computed as 14 px per
                                                                                                            ' numerator character, so numerators containing ^
                                                                                                            ' get a bar a little longer than their glyphs.
                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, point3 + 4, yy - 12)
                                                                                                            point3 = point3 + 10
                                                                                                        Else
                                                                                                            If moji.Substring(i3, 1) >= "a" And moji.Substring(i3, 1) <= "z" Then
                                                                                                                g.DrawString(moji.Substring(i3, 1), fonttype3, Brushes.Black, point3, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g.DrawString(moji.Substring(i3, 1), fonttype1, Brushes.Black, point3, yy - 12)
                                                                                                            End If
                                                                                                            point3 = point3 + 14
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                                If t1x = 6 Then
                                                                                                    If moji.Substring(i3, 1) = "+" Or moji.Substring(i3, 1) = "-" Then
                                                                                                        ensan = point3 + 5 - 14
                                                                                                    End If
                                                                                                End If
                                                                                            Next
                                                                                            ' For "#√3+1/2#" with P = xx + x + 5, the √ is at P,
                                                                                            ' t2y = P + 20 and the 3 is at P + 17. The "+" moves
                                                                                            ' point3 to P + 45, making ensan = P + 36, and the
                                                                                            ' final point3 is P + 64. The overline therefore
                                                                                            ' runs from P + 20 to P + 36 and covers only the 3.
                                                                                            If t1x = 6 Then
                                                                                                point3 = point3 + 5
                                                                                                ' The overline starts 5 px after the √. It ends at
                                                                                                ' the last "+" or "-" found after the root, or 5 px
                                                                                                ' past the numerator when there is none, so a
                                                                                                ' following term is left outside it.
                                                                                                If point3 > ensan And ensan > 0 Then
                                                                                                    g.DrawLine(pen1b, t2y, yy - 11, ensan, yy - 11)
                                                                                                Else
                                                                                                    g.DrawLine(pen1b, t2y, yy - 11, point3, yy - 11)
                                                                                                End If

                                                                                            End If

                                                                                            ' Here the denominator is moved right by sx plus
                                                                                            ' point4 so that it sits centred under the longer
                                                                                            ' numerator.
                                                                                            For i3 As Integer = 0 To moji2.Length - 1
                                                                                                ' In the same example, sx = (4 - 1) * 7 = 21 and
                                                                                                ' point4 = 2, so the denominator 2 is drawn at xx +
                                                                                                ' x + 28, which is P + 23.
                                                                                                If moji2.Substring(i3, 1) >= "a" And moji2.Substring(i3, 1) <= "z" Then
                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype3, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    If moji2.Substring(i3, 1) = "^" Then
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 12 + 2)
                                                                                                    Else
                                                                                                        If moji2.Substring(i3, 1) = "ß" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 8)
                                                                                                            cflag = True
                                                                                                            g.DrawLine(pen1b, xx + x + 15 + sx + point4 + 15 * (i3 + 1), 25 + yy - 9, xx + x + 15 + sx + point4 + 15 * (i3 + 1) + 10, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If moji2.Substring(i3, 1) = "á" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 8)
                                                                                                                cflag = True
                                                                                                                g.DrawLine(pen1b, xx + x + 15 + sx + point4 + 15 * (i3 + 1), 25 + yy - 9, xx + x + 15 + sx + point4 + 15 * (i3 + 1) + 25, 25 + yy - 9)
                                                                                                            Else
                                                                                                                If cflag = False Then
                                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 12)
                                                                                                                Else
                                                                                                                    g.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 8)
                                                                                                                End If

                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                End If

                                                                                            Next
                                                                                            ' The bar width follows the numerator at 14 px per
                                                                                            ' character, plus 5 px and plus t1x.
                                                                                            t3y = moji.ToString.Length * 14 + 5
                                                                                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + t3y + 7 + t1x, 25 + yy - 12)
                                                                                            ' In the same example, t3y = 4 * 14 + 5 = 61. The
                                                                                            ' bar runs from xx + x + 5 to xx + x + 74, and x
                                                                                            ' advances 74, or 76 counting the 2 px gap. Without
                                                                                            ' the root, t1x stays 0 and the advance is 68.
                                                                                            x = x + t3y + 7 + 5 + t1x - 5
                                                                                            y = y + moji.ToString.Length + 1
                                                                                        End If


                                                                                    End If
                                                                                End If

                                                                            Else
                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                                                                                ' Width follows the Shift_JIS byte count. A
                                                                                ' single-byte character advances 14 px and counts as
                                                                                ' one unit of y, while a double-byte one advances 28
                                                                                ' px and counts as two. ° takes the double-byte
                                                                                ' branch but advances only 12 px.
                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                    x = x + 14
                                                                                    y = y + 1
                                                                                Else
                                                                                    ' ° still adds 2 to y below, so it uses two units of
                                                                                    ' the line budget while taking only 12 px.
                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                        x = x + 12
                                                                                    Else
                                                                                        x = x + 28
                                                                                    End If
                                                                                    y = y + 2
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
            ' y counts half-width units and su is the line length in full-width characters. A line
            ' therefore wraps after su * 2 units or once x passes 27 * su px. For example, su = 35
            ' wraps after 70 units or 945 px, and su = 25 wraps after 50 units or 675 px. Each new
            ' line starts 40 px (gyou) lower at x = 0.
            If y >= su * 2 Or x > 27 * su Then
                ' If the next character is 。, ，, "," or ｡, it is drawn at the end of this line
                ' instead of starting the next one. The current character is removed here and a
                ' space is appended, so the Remove below drops the punctuation mark and the
                ' remaining length still matches the loop count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation mark is drawn at the current x, past the point that
                    ' triggered the wrap, so it can extend beyond 27 * su px.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ' The wrap test runs only after a whole token, so a root, @ run or fraction is
                ' never split between lines. A long token can carry x well past 27 * su before the
                ' line breaks.
                sx = x
                y = 0
                ' Only yy moves. xx is unchanged, so every wrapped line restarts at the caller's
                ' left edge, 40 px below the previous line.
                yy = yy + gyou
                x = 0
            End If
            ' This drops the character just handled. For &, @, ¢ and # tokens it is the closing
            ' delimiter that the token code left at the front.
            st = st.Remove(0, 1)
        Next
        ' The bracket scratch bitmap lives for the whole call, so it is released only here, after
        ' the last pass.
        g5.Dispose() : img5.Dispose()

    End Sub
    ''' <summary>
    ''' Uses the same markup rules as gyou2 but draws onto img3 through g3. Þ and Ý are not
    ''' recognised here and are drawn as ordinary characters. Fraction denominators treat only
    ''' lower-case letters specially, so ^, ß and á print as plain characters.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String,
               ByVal su As Integer)
        Dim moji As String
        Dim moji2 As String
        ' Same scratch-bitmap use as in gyou2, but the stretched brackets and braces are stamped
        ' onto img3 through g3.
        Dim img5 As Bitmap = New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        Dim x As Integer
        Dim y As Integer

        Dim point3 As Integer
        Dim point4 As Integer
        Dim t1x As Integer
        Dim t1y As Integer
        Dim t2y As Integer
        Dim t3y As Integer
        Dim ensan As Integer
        Dim i1x As Integer

        Dim t As String
        Dim target As String
        Dim sx As Integer
        Dim gyou As Integer
        gyou = 40

        yy = 12 + yy
        x = 0
        y = 0

        Dim len As Integer
        ' As in gyou2, the pass count is fixed from the original length, and the tokens below pad
        ' st to keep Remove(0, 1) valid.
        len = st.Length
        For i As Integer = 1 To len

            ' Lower-case letters are tested against a plain a to z range on the first character
            ' only. They get the same italic font, 4 px lift and 15 or 22 px advance as in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                y = y + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                Else
                    If Strings.Left(st, 1) = "¡" Then
                        g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        y = y + 1
                    Else
                        If Strings.Left(st, 1) = "Í" Then
                            g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                            x = x + 11
                            y = y + 1
                        Else
                            If Strings.Left(st, 1) = "Ì" Then
                                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                                x = x + 14 - 5 + 3
                                y = y + 1
                            Else
                                If Strings.Left(st, 1) = "Ú" Then
                                    g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                    g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                                    x = x + 11
                                    y = y + 1
                                Else
                                    If Strings.Left(st, 1) = "Ù" Then
                                        g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                        g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                                        x = x + 14 - 5 + 3
                                        y = y + 1
                                    Else
                                        If Strings.Left(st, 1) = "&" Then

                                            ' Same delimiter search and space padding as the root
                                            ' token in gyou2. A missing closing & throws from
                                            ' Strings.Left here too.
                                            st = st.Remove(0, 1) & "   "
                                            t1y = st.IndexOf("&")
                                            t = Strings.Left(st, t1y)
                                            target = ""
                                            For ii As Integer = 1 To t.Length + 2
                                                target = target & " "
                                            Next
                                            st = st.Remove(0, t1y) & target

                                            g3.DrawString("√", fonttype1, Brushes.Black, xx + x + 3, yy)
                                            g3.DrawString(t, fonttype1, Brushes.Black, xx + x + 3 + 19, yy)
                                            x = x + t.Length * 16 + 24
                                            y = y + t.Length + 1
                                            g3.DrawLine(pen1b, xx + x - t.Length * 16, yy + 1, xx + x, yy + 1)

                                        Else
                                            If Strings.Left(st, 1) = "@" Then

                                                st = st.Remove(0, 1) & "   "
                                                t1y = st.IndexOf("@")
                                                t = Strings.Left(st, t1y)
                                                target = ""
                                                For ii As Integer = 1 To t.Length + 2
                                                    target = target & " "
                                                Next
                                                st = st.Remove(0, t1y) & target

                                                g3.DrawString(t, fonttype1, Brushes.Black, xx + x + 3, yy)
                                                x = x + t.Length * 16
                                                y = y + t.Length

                                            Else
                                                If Strings.Left(st, 1) = "¢" Then

                                                    st = st.Remove(0, 1) & "   "
                                                    t1y = st.IndexOf("¢")
                                                    t = Strings.Left(st, t1y)
                                                    target = ""
                                                    For ii As Integer = 1 To t.Length + 2
                                                        target = target & " "
                                                    Next
                                                    st = st.Remove(0, t1y) & target

                                                    g3.DrawString(t, fonttype1, Brushes.Black, xx + x + 3, yy)
                                                    x = x + t.Length * 16
                                                    y = y + t.Length
                                                    g3.DrawArc(pen1b, xx + x - t.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                                                Else
                                                    If Strings.Left(st, 1) = "Æ" Then
                                                        g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                                                        g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                                                        x = x + 17
                                                        y = y + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "^" Then
                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                                                            x = x + 12
                                                            y = y + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ò" Then
                                                                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                                                                x = x + 12
                                                                y = y + 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ó" Then
                                                                    g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                                                                    x = x + 12
                                                                    y = y + 1
                                                                Else
                                                                    ' Fraction parsing matches gyou2, including the 2 px
                                                                    ' gap and the "0" and denominator-"1" shortcuts. It
                                                                    ' throws in the same way when "/" or the closing #
                                                                    ' is missing.
                                                                    If Strings.Left(st, 1) = "#" Then
                                                                        st = st.Remove(0, 1) & "  "
                                                                        i1x = st.IndexOf("/")
                                                                        moji = Strings.Left(st, i1x)
                                                                        st = st.Remove(0, i1x + 1) & "                   　  "
                                                                        i1x = st.IndexOf("#")
                                                                        moji2 = Strings.Left(st, i1x)
                                                                        st = st.Remove(0, i1x) & "                    　 "
                                                                        x = x + 2
                                                                        If moji = "0" Then
                                                                            g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                                                                            x = x + 15
                                                                            y = y + 1
                                                                        Else
                                                                            If moji2 = "1" Then
                                                                                g3.DrawString(moji, fonttype1, Brushes.Black, xx + x, yy)
                                                                                x = x + moji.Length * 15
                                                                                y = y + moji.ToString.Length
                                                                            Else
                                                                                If moji.ToString.Length < moji2.ToString.Length Then
                                                                                    sx = (moji2.ToString.Length - moji.ToString.Length) * 7
                                                                                    point3 = xx + x + 5
                                                                                    t1x = 0
                                                                                    t2y = 0
                                                                                    t3y = 0
                                                                                    point4 = 0
                                                                                    ensan = 0
                                                                                    For i3 As Integer = 0 To moji.Length - 1
                                                                                        ' In this shorter-numerator branch, the numerator √
                                                                                        ' advances point3 and sets t1x, but no overline is
                                                                                        ' drawn for it afterwards, unlike in gyou2.
                                                                                        If moji.Substring(i3, 1) = "√" Then
                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, point3 + sx, yy - 12)
                                                                                            t2y = point3 + 15 + 5
                                                                                            point3 = point3 + 15 + 2
                                                                                            t1x = 6
                                                                                            point4 = 2
                                                                                        Else
                                                                                            If moji.Substring(i3, 1) = "Æ" Then
                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, point3 + sx, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, point3 + sx, yy - 4)
                                                                                                point3 = point3 + 14
                                                                                            Else
                                                                                                If moji.Substring(i3, 1) = "^" Then
                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, point3 + sx + 4, yy - 12)
                                                                                                    point3 = point3 + 10
                                                                                                Else
                                                                                                    If moji.Substring(i3, 1) >= "a" And moji.Substring(i3, 1) <= "z" Then
                                                                                                        g3.DrawString(moji.Substring(i3, 1), fonttype3, Brushes.Black, point3 + sx, yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(moji.Substring(i3, 1), fonttype1, Brushes.Black, point3 + sx, yy - 12)
                                                                                                    End If
                                                                                                    point3 = point3 + 14
                                                                                                End If
                                                                                            End If
                                                                                        End If

                                                                                        If t1x = 6 Then
                                                                                            If moji.Substring(i3, 1) = "+" Or moji.Substring(i3, 1) = "-" Then
                                                                                                ensan = point3 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                                    ' Denominator characters sit on the same 15 px grid
                                                                                    ' as in gyou2. Only lower-case letters get the
                                                                                    ' italic font and 3 px lift, and nothing here sets a
                                                                                    ' lower baseline.
                                                                                    For i3 As Integer = 0 To moji2.Length - 1
                                                                                        If moji2.Substring(i3, 1) >= "a" And moji2.Substring(i3, 1) <= "z" Then
                                                                                            g3.DrawString(moji2.Substring(i3, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                        Else
                                                                                            g3.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i3, 23 + yy - 12)
                                                                                        End If
                                                                                    Next
                                                                                    t3y = moji2.ToString.Length * 13 + 5
                                                                                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + t3y + 13, 25 + yy - 12)
                                                                                    x = x + t3y + 7 + 5
                                                                                    y = y + moji2.ToString.Length + 1
                                                                                Else
                                                                                    ' The longer-numerator branch matches gyou2's,
                                                                                    ' including the overline that stops at the first "+"
                                                                                    ' or "-" after the root and the 2 px point4 shift of
                                                                                    ' the denominator.
                                                                                    sx = (moji.ToString.Length - moji2.ToString.Length) * 7
                                                                                    point3 = xx + x + 5
                                                                                    t1x = 0
                                                                                    t2y = 0
                                                                                    t3y = 0
                                                                                    point4 = 0
                                                                                    ensan = 0
                                                                                    For i3 As Integer = 0 To moji.Length - 1
                                                                                        If moji.Substring(i3, 1) = "√" Then
                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, point3, yy - 12)
                                                                                            t2y = point3 + 15 + 5
                                                                                            point3 = point3 + 15 + 2
                                                                                            t1x = 6
                                                                                            point4 = 2
                                                                                        Else
                                                                                            If moji.Substring(i3, 1) = "Æ" Then
                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, point3, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, point3, yy - 4)
                                                                                                point3 = point3 + 14
                                                                                            Else
                                                                                                If moji.Substring(i3, 1) = "^" Then
                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, point3 + 4, yy - 12)
                                                                                                    point3 = point3 + 10
                                                                                                Else
                                                                                                    If moji.Substring(i3, 1) >= "a" And moji.Substring(i3, 1) <= "z" Then
                                                                                                        g3.DrawString(moji.Substring(i3, 1), fonttype3, Brushes.Black, point3, yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(moji.Substring(i3, 1), fonttype1, Brushes.Black, point3, yy - 12)
                                                                                                    End If
                                                                                                    point3 = point3 + 14
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                        If t1x = 6 Then
                                                                                            If moji.Substring(i3, 1) = "+" Or moji.Substring(i3, 1) = "-" Then
                                                                                                ensan = point3 + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                                    If t1x = 6 Then
                                                                                        point3 = point3 + 5
                                                                                        If point3 > ensan And ensan > 0 Then
                                                                                            g3.DrawLine(pen1b, t2y, yy - 11, ensan, yy - 11)
                                                                                        Else
                                                                                            g3.DrawLine(pen1b, t2y, yy - 11, point3, yy - 11)
                                                                                        End If

                                                                                    End If
                                                                                    ' Denominator characters move right by sx plus
                                                                                    ' point4, as in gyou2. For "#√3+1/2#" the 2 again
                                                                                    ' lands at xx + x + 28.
                                                                                    For i3 As Integer = 0 To moji2.Length - 1
                                                                                        If moji2.Substring(i3, 1) >= "a" And moji2.Substring(i3, 1) <= "z" Then
                                                                                            g3.DrawString(moji2.Substring(i3, 1), fonttype3, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 12 - 5 + 2)
                                                                                        Else
                                                                                            g3.DrawString(moji2.Substring(i3, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + point4 + 15 * i3, 23 + yy - 12)
                                                                                        End If
                                                                                    Next
                                                                                    t3y = moji.ToString.Length * 14 + 5
                                                                                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + t3y + 7 + t1x, 25 + yy - 12)
                                                                                    x = x + t3y + 7 + 5 + t1x - 5
                                                                                    y = y + moji.ToString.Length + 1
                                                                                End If


                                                                            End If
                                                                        End If
                                                                    Else
                                                                        ' Plain characters use the same Shift_JIS width rule
                                                                        ' as gyou2: 14 px and one unit for single-byte
                                                                        ' characters, 28 px and two units for double-byte
                                                                        ' ones, and 12 px for °.
                                                                        g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                                                                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                            x = x + 14
                                                                            y = y + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "°" Then
                                                                                x = x + 12
                                                                            Else
                                                                                x = x + 28
                                                                            End If
                                                                            y = y + 2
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
            ' Same wrap rule as gyou2. Wrapping happens after su * 2 half-width units or once x
            ' passes 27 * su px, and a following 。, ，, "," or ｡ is pulled onto the current line.
            If y >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sx = x
                y = 0
                yy = yy + gyou
                x = 0
            End If
            ' This drops the character just handled or a token's closing delimiter, one per pass,
            ' as in gyou2.
            st = st.Remove(0, 1)
        Next
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the preview canvas (610×908), not the full-resolution img. Passing True keeps the
    ''' image on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult

        ' The question uses Yes and No buttons, and any answer other than Yes leaves the clipboard
        ' untouched.
        result = MessageBox.Show("クリックボードにコピーしますか？", _
            "", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                ' Image is Nothing until the last line of Load assigns canvas, and this check
                ' skips the copy in that case.
                If (.Image IsNot Nothing) Then
                    ' クリップボードにはサイズそのままで張り付けられます
                    Clipboard.SetDataObject(.Image, True)

                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")


        End If

    End Sub

    ''' <summary>
    ''' Builds the whole page once. It picks the fonts, copies the problem data from Form45, paints
    ''' the heading and 30 problems onto img, optionally redraws them inline, draws the divider and
    ''' then reduces img into canvas for PictureBox1. Later changes to Form45's arrays do not reach
    ''' this form, because the strings are copied here.
    ''' </summary>
    Private Sub Form47_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' gyou and midashi are joined below so the heading is laid out by a single gyou2 call.
        Dim gyou As String
        Dim midashi As String
        ' Fonts are chosen before anything is drawn because every gyou2 call below uses them. When
        ' RadioButton1 on Form45 is checked, the bold set is used.
        If Form45.RadioButton1.Checked Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
        End If

        ' Form45 is read through its VB default instance, so the values come from that one
        ' instance. Slot 0 is never copied, and strings cannot be changed in place, so reassigning
        ' Form45's slots later leaves these copies as they were.
        For i = 1 To 100
            monkota(i) = Form45.monkota(i)
            monkotas(i) = Form45.monkotas(i)
            mondai(i) = Form45.mondai(i)
            za(i) = Form45.za(i)
        Next
        ' A new Bitmap starts fully transparent; filling it white gives the page an opaque
        ' background for the preview and the clipboard copy.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The heading is 13 full-width characters, counting 問 and 。, at 28 px and two units each:
        ' 364 px and 26 units. That is under both 40 units and 27 * 20 = 540 px, so it stays on
        ' one line.
        gyou = "　次の式を計算しなさい。"
        midashi = "問"
        ' The heading is drawn at the top left with su = 20, so it wraps after 40 half-width
        ' units.
        gyou2(0, 0, midashi & gyou, 20)

        ' Row i starts at y = 121 * i - 40, which is 81 for problem 1 and 1775 for problem 15.
        ' Problems 16 to 30 reuse rows 1 to 15 in the right-hand column at x = 686.
        For i = 1 To 30
            ' When both za(i) and za(i + 30) are empty, the row shows mondai(i), with "    =" and
            ' monkotas(i) 50 px below it. Otherwise the row holds two side-by-side blocks. Both
            ' blocks draw mondai(i + 30) with mondai(i + 60) 25 px lower and a 160 px rule. The
            ' first block uses za(i) and monkotas(i), and the second uses za(i + 30) and
            ' monkotas(i + 30).
            If za(i) = "" And za(i + 30) = "" Then
                ' Rows 1 to 15 go in the left column, and rows 16 to 30 reuse the same heights on
                ' the right.
                If i <= 15 Then
                    ' Labels (10) to (15) start 14 px further left, one half-width cell, so the
                    ' text after them lines up with (1) to (9).
                    If i > 9 Then
                        ' "(10) " is five half-width cells (70 px) and "(9) " is four (56 px).
                        ' Starting at 36 and 50 respectively, the problem text after the label
                        ' begins at x = 106 in both cases.
                        gyou2(36, 121 * i - 40, "(" & i.ToString & ") " & mondai(i), 35)
                        ' The answer line starts 50 px lower, and its four spaces and "=" take 70
                        ' px. monkotas therefore begins at x = 106 for rows 10 to 15 and x = 120
                        ' for rows 1 to 9. A mondai(i) that wraps continues 40 px down, 10 px
                        ' above this line.
                        gyou2(36, 121 * i - 40 + 50, "    =" & monkotas(i), 35)
                    Else
                        gyou2(50, 121 * i - 40, "(" & i.ToString & ") " & mondai(i), 35)
                        gyou2(50, 121 * i - 40 + 50, "    =" & monkotas(i), 35)
                    End If

                Else
                    ' "(16) " to "(30) " are five cells wide, so both the problem text and the
                    ' answer line's monkotas begin at 686 + 70 = 756.
                    gyou2(686, 121 * (i - 15) - 40, "(" & i.ToString & ") " & mondai(i), 35)
                    gyou2(686, 121 * (i - 15) - 40 + 50, "    =" & monkotas(i), 35)
                End If
            Else
                If i <= 15 Then
                    If i > 9 Then
                        ' Only the label is drawn at the row's left edge in this layout. The two
                        ' blocks start at x = 156 and 406, to the right of the label's end at 106.
                        gyou2(36, 121 * i - 40, "(" & i.ToString & ") ", 25)
                    Else
                        gyou2(50, 121 * i - 40, "(" & i.ToString & ") ", 25)
                    End If
                    ' In each block, mondai(i + 30) has its text top at row + 12 (gyou2 adds 12).
                    ' mondai(i + 60) and the za text sit at row + 37, the rule at row + 65, and
                    ' monkotas at row + 62.
                    gyou2(156, 121 * i - 40, mondai(i + 30), 25)
                    gyou2(156, 121 * i - 40 + 25, mondai(i + 60), 25)
                    ' The rule runs from x = 120 to 280, or 370 to 530 for the second block, 65 px
                    ' below the row's top.
                    g.DrawLine(pen1b, 120, 121 * i + 25, 280, 121 * i + 25)
                    ' za(i) starts at the rule's left end, x = 120, on the same line as mondai(i +
                    ' 60), which begins 36 px further right at 156.
                    gyou2(120, 121 * i - 40 + 25, za(i), 25)
                    ' The leading space takes 14 px, so monkotas(i) starts at 142 + 14 = 156,
                    ' directly under the mondai text of this block.
                    gyou2(142, 121 * i - 40 + 50, " " & monkotas(i), 25)

                    ' The second block repeats the first 250 px to the right: the text at 406, the
                    ' rule from 370 and the answer space at 392.
                    gyou2(406, 121 * i - 40, mondai(i + 30), 25)
                    gyou2(406, 121 * i - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 370, 121 * i + 25, 530, 121 * i + 25)
                    gyou2(370, 121 * i - 40 + 25, za(i + 30), 25)
                    gyou2(392, 121 * i - 40 + 50, " " & monkotas(i + 30), 25)
                Else
                    ' The right-column label gets su = 35, but at five half-width cells it never
                    ' reaches either wrap limit, so su has no effect here.
                    gyou2(686, 121 * (i - 15) - 40, "(" & i.ToString & ") ", 35)
                    ' The right-column blocks start at 806 and 1056, exactly 650 px right of the
                    ' left-column blocks at 156 and 406. Their rules and za text are offset by 650
                    ' px in the same way.
                    gyou2(806, 121 * (i - 15) - 40, mondai(i + 30), 25)
                    gyou2(806, 121 * (i - 15) - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 770, 121 * (i - 15) + 25, 930, 121 * (i - 15) + 25)
                    gyou2(770, 121 * (i - 15) - 40 + 25, za(i), 25)
                    gyou2(792, 121 * (i - 15) - 40 + 50, " " & monkotas(i), 25)

                    gyou2(1056, 121 * (i - 15) - 40, mondai(i + 30), 25)
                    gyou2(1056, 121 * (i - 15) - 40 + 25, mondai(i + 60), 25)
                    g.DrawLine(pen1b, 1020, 121 * (i - 15) + 25, 1180, 121 * (i - 15) + 25)
                    gyou2(1020, 121 * (i - 15) - 40 + 25, za(i + 30), 25)
                    gyou2(1042, 121 * (i - 15) - 40 + 50, " " & monkotas(i + 30), 25)

                End If
            End If
        Next

        ' When monnum is 10, the rows of the first pass are blanked below the heading (row 1
        ' starts at y = 81) and every problem is drawn again at its row position with its answer
        ' appended.
        If monnum = 10 Then
            ' The rectangle's height runs past the bottom of img and is clipped, so this clears
            ' everything from y = 81 down. That includes any two-block rows drawn in the first
            ' pass.
            g.FillRectangle(Brushes.White, 0, 81, img.Width, img.Height)
            For i = 1 To 30
                If i <= 15 Then
                    If i > 9 Then
                        ' The problem and its answer share one line, joined by " =". With su = 35,
                        ' anything past 70 units or 945 px wraps 40 px down within the 121 px row.
                        gyou2(36, 121 * i - 40, "(" & i.ToString & ") " & mondai(i) & " =" & monkotas(i), 35)
                    Else
                        gyou2(50, 121 * i - 40, "(" & i.ToString & ") " & mondai(i) & " =" & monkotas(i), 35)
                    End If
                Else
                    gyou2(686, 121 * (i - 15) - 40, "(" & i.ToString & ") " & mondai(i) & " =" & monkotas(i), 35)
                End If
            Next
        End If

        ' Column divider, drawn after every row. Bracket glyphs stamp opaque white 50×200 blocks
        ' onto img and would erase the divider if it were drawn earlier.
        g.DrawLine(pen1b, 650, 50, 650, 1910)
        ' Reduces img into the preview canvas. Printing uses img itself, not this reduced copy.
        gc.DrawImage(img, 0, 0, 610, 908)
        ' The PictureBox is given canvas itself, the 610×908 reduced copy. The clipboard handler
        ' copies this same bitmap, while printing uses the full-size img.
        PictureBox1.Image = canvas

    End Sub
End Class
