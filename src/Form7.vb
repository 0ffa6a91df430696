' Draws a worksheet of numbered problems and answers, copied from Form5's arrays, onto the
' 1300×1935 bitmap img, shows a scaled copy in PictureBox1, and prints it or copies the preview on
' request. Form7_Load chooses the fonts, copies the arrays and calls gyou2 once per heading or
' row. gyou2 reads its string one character at a time, turns marker characters into roots,
' fractions, raised digits, stretched brackets and plus-minus signs, and wraps lines. The print
' handler reuses img, while the clipboard gets the reduced canvas. gyou23 and kakko apply the same
' drawing to img3, and every routine needs the fonts Form7_Load assigns.
Imports System.Drawing.Printing

Public Class Form7

    Dim memoryImage As Bitmap

    ''' <summary>
    ''' Preview surface of 610×908, which keeps img's proportions (1300 × 0.469 ≈ 610 and 1935 ×
    ''' 0.469 ≈ 908). Form7_Load paints the finished img into it through gc and hands it to
    ''' PictureBox1, so the clipboard copy is this reduced image and not img.
    ''' </summary>
    Public canvas As New Bitmap(610, 908)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Full-size worksheet that gyou2, gkakko and Form7_Load draw on through g. pd_PrintPage prints
    ''' this bitmap rather than the preview, so the page gets the full resolution.
    ''' </summary>
    Dim img As New Bitmap(1300, 1935)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Smaller 300×600 surface written by gyou23 and kakko through g3; it follows the same layout
    ''' rules as img but is a separate bitmap.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed font pool. Form7_Load copies three of these into fonttype1 to fonttype3, and the
    ''' drawing routines only ever use those three roles.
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

    ''' <summary>
    ''' Bold set chosen when Form5.RadioButton1 is checked: fntb for body text, fnttb for the small
    ''' raised digits and fntccb for lowercase letters, which stay italic in both sets.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)

    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every root overline, fraction bar, arc, answer rule and the column divider in
    ''' this class.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random()

    ''' <summary>
    ''' Problem data copied from Form5 on load, indices 1 to 100 only, so index 0 stays Nothing. The
    ''' rows read at most mondai(75), monkotas(45) and za(45), because the k + 30 and k + 60 offsets
    ''' are only used for k up to 15.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(121) As String
    ''' <summary>
    ''' Form7_Load checks this for the value 10 to switch to the one-line layout. The default 0
    ''' keeps the two-line layout, so a caller has to assign it before the form loads for the switch
    ''' to apply.
    ''' </summary>
    Public monnum As Integer

    ''' <summary>
    ''' Font roles used by gyou2 and gyou23: fonttype1 for normal glyphs, roots and brackets,
    ''' fonttype2 for small raised digits, fonttype3 for lowercase letters. They stay Nothing until
    ''' Form7_Load assigns them, and DrawString with a Nothing font raises an exception, so no
    ''' drawing routine may run before that point.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font

    Public za(100) As String
    ''' <summary>
    ''' Counts the bytes the text takes in Shift_JIS, where ASCII characters take one byte and
    ''' full-width characters take two. gyou2 compares this with the character count to tell
    ''' half-width from full-width glyphs, e.g. "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        'バイト数返す
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    ''' <summary>
    ''' Returns the last iLength characters: sRight("abcde", 2) takes Substring(3) and gives "de". A
    ''' length larger than the string returns the whole string, while a negative length reaches
    ''' Substring with an index past the end and throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' 文字列右端から「iLength」の長さの部分を返す
        If iLength <= stTarget.Length Then

            Return stTarget.Substring(stTarget.Length - iLength)

        Else

            ' Asking for more characters than the string holds returns it unchanged instead of
            ' throwing.
            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Returns the first iLength characters: sLeft("abcde", 2) gives "ab", and sLeft("abc", 5)
    ''' gives "abc" because the length exceeds the string. A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' 文字列左端から「iLength」の長さの部分を返す
        If iLength <= stTarget.Length Then

            Return stTarget.Substring(0, iLength)

        Else

            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Prints img on one page. A new PrintDocument is built on every click and wired to
    ''' pd_PrintPage, then shown first in the printer dialog and then in the page setup dialog.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

        Dim pdiag As New PrintDialog()
        pdiag.Document = pd

        'PageSetupDialogを表示する
        Dim dlg As New PageSetupDialog()
        dlg.Document = pd

        ' PageSettings margins are in hundredths of an inch, so 150 gives 1.5 inches on each side.
        ' Because the dialog is bound to pd, these become pd's default page settings and start as
        ' the values shown in the setup dialog.
        dlg.PageSettings.Margins.Top = 150

        dlg.PageSettings.Margins.Bottom = 150

        dlg.PageSettings.Margins.Right = 150

        dlg.PageSettings.Margins.Left = 150

        ' Printing happens only when both dialogs return OK. The printer dialog comes first, so
        ' cancelling it skips page setup altogether.
        If pdiag.ShowDialog() = DialogResult.OK Then
            If dlg.ShowDialog() = DialogResult.OK Then
                pd.Print()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Single-page handler. The whole worksheet is fitted into the area inside the margins chosen
    ''' in the setup dialog.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim rct As Rectangle = e.MarginBounds

        ' DrawImage with a rectangle stretches img to fill MarginBounds exactly, so the printed
        ' proportions follow the margin box, not the 1300×1935 bitmap.
        e.Graphics.DrawImage(img, rct)

        ' Setting HasMorePages to False ends the job after this page; the worksheet never spans
        ' pages.
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a "{" stretched vertically onto img3. The brace is rendered at natural size into a
    ''' white 30×60 scratch bitmap and then drawn 30 wide and bai tall, so bai = 120 doubles its
    ''' height and bai = 60 leaves it unscaled.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim gyou As Bitmap = New Bitmap(30, 60)
        Dim gc2 As Graphics = Graphics.FromImage(gyou)

        gc2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The offsets −10 and −13 place the glyph's visible part near (xx, yy). The scratch bitmap
        ' is opaque white, so it blanks a 30 × bai area of img3 under it.
        g3.DrawImage(gyou, xx - 10, yy - 13, 30, bai)
        gc2.Dispose() : gyou.Dispose()

    End Sub

    ''' <summary>
    ''' Same as kakko but draws onto img through g, so the brace appears on the printed worksheet.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim gyou As Bitmap = New Bitmap(30, 60)
        Dim gc2 As Graphics = Graphics.FromImage(gyou)

        gc2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(gyou, xx - 10, yy - 13, 30, bai)
        gc2.Dispose() : gyou.Dispose()

    End Sub


    ''' <summary>
    ''' Lays out st on img starting at (xx, yy), wrapping after su full-width characters. bung is
    ''' the pen offset in pixels and bungc counts width units: half-width glyphs add 1 and
    ''' full-width add 2, so a line holds su × 2 units. Marker characters trigger special drawing;
    ''' the text between paired markers (&amp;, @, ¢ and #…/…#) is consumed in a single pass.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i As Integer
        Dim bung As Integer
        Dim bungc As Integer
        Dim bungd As Integer
        Dim bunsen As Integer
        Dim midasi As Integer
        Dim gyoumatu As Integer
        Dim bai As Integer
        Dim px As Integer
        Dim rooth As Integer
        Dim rstart As Integer
        Dim rend As Integer
        Dim rcut As Integer
        Dim roff As Integer
        Dim s As Integer
        Dim s2 As String
        Dim s3 As String
        ' Scratch bitmap for the stretched brackets: each glyph is drawn here on white and then
        ' scaled onto img.
        Dim pic1 As New Bitmap(50, 100)
        Dim gc1 As Graphics = Graphics.FromImage(pic1)
        ' kansu moves denominator glyphs 4 px lower. It is switched by the Þ and Ý markers and by
        ' a root inside a denominator, and it keeps its value across the rest of st.
        Dim kansu As Boolean
        kansu = False
        ' Line pitch: each wrap moves yy down by 40 px.
        bai = 40
        ' Body text sits 12 px below the caller's yy, so numerators drawn at yy − 12 land exactly
        ' on the caller's y and denominators fall below the body line.
        yy = 12 + yy

        bung = 0
        bungc = 0
        Dim wwx As Integer
        Dim wwc As Integer
        ' The For bound is read once, so the loop runs as many times as st had characters on
        ' entry. Each pass handles the first character of st and removes it at the bottom.
        ' Multi-character markers consume their whole group in one pass and append spaces, so
        ' later passes always find a character to remove; those spaces only advance the pen and
        ' can trigger a wrap.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and leave the pen where it is; they only set or clear kansu for
            ' the denominators that follow.
            If Strings.Left(st, 1) = "Þ" Then
                kansu = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    kansu = False
                Else
                    ' Lowercase letters use fonttype3, which is italic in both font sets, and are
                    ' drawn 4 px higher (yy − 6 + 2) than other body text.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + bung, yy - 6 + 2)

                        ' m and w get 22 px because they are wider than the other letters, which
                        ' get 15 px. Both count as one width unit.
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            bung = bung + 22
                        Else
                            bung = bung + 15
                        End If

                        bungc = bungc + 1
                    Else
                        ' ~ and ¡ draw a small 3 or 4 in fonttype2 at body height; the smaller
                        ' font makes the digit sit near the top of the line, like an exponent.
                        ' Each advances 12 px and counts one unit.
                        If Strings.Left(st, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + bung + 3, yy)
                            bung = bung + 12
                            bungc = bungc + 1
                        Else
                            If Strings.Left(st, 1) = "¡" Then
                                g.DrawString("4", fonttype2, Brushes.Black, xx + bung + 3, yy)
                                bung = bung + 12
                                bungc = bungc + 1
                            Else
                                ' The four bracket markers render (, ), { or } into pic1 and draw
                                ' it scaled to 50×200, twice the scratch height, so the bracket
                                ' can span a fraction. The opening ones advance 11 px and the
                                ' closing ones 12 px (14 − 5 + 3).
                                If Strings.Left(st, 1) = "Í" Then
                                    gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    gc1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                    ' pic1 is opaque white, so this blanks a 50×200 area of img to
                                    ' the right of the pen; anything drawn there earlier
                                    ' disappears, while later glyphs land on top.
                                    g.DrawImage(pic1, xx + bung + 5, yy - 12, 50, 200)
                                    bung = bung + 11
                                    bungc = bungc + 1
                                Else
                                    If Strings.Left(st, 1) = "Ì" Then
                                        gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gc1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                        g.DrawImage(pic1, xx + bung + 3, yy - 12, 50, 200)
                                        bung = bung + 14 - 5 + 3
                                        bungc = bungc + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ú" Then
                                            gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            gc1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                            g.DrawImage(pic1, xx + bung + 5, yy - 12, 50, 200)
                                            bung = bung + 11
                                            bungc = bungc + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ù" Then
                                                gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gc1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                g.DrawImage(pic1, xx + bung + 3, yy - 12, 50, 200)
                                                bung = bung + 14 - 5 + 3
                                                bungc = bungc + 1
                                            Else
                                                ' &…& draws a root sign followed by the enclosed
                                                ' text. The closing & must be present: without it
                                                ' IndexOf returns −1, and Strings.Left with a
                                                ' negative length throws.
                                                If Strings.Left(st, 1) = "&" Then
                                                    ' Trace for "&3&x": removing & and adding three
                                                    ' spaces gives "3&x   "; midasi = 1 and s2 = "3".
                                                    ' Removing s2 and appending s2.Length + 2 spaces
                                                    ' leaves st starting at the closing &, which the
                                                    ' removal at the bottom of the loop drops.
                                                    st = st.Remove(0, 1) & "   "
                                                    midasi = st.IndexOf("&")
                                                    s2 = Strings.Left(st, midasi)
                                                    s3 = ""
                                                    For s = 1 To s2.Length + 2
                                                        s3 = s3 & " "
                                                    Next
                                                    st = st.Remove(0, midasi) & s3
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + bung + 3, yy)
                                                    g.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3 + 19, yy)
                                                    ' Width is 16 px per enclosed character plus 24 for
                                                    ' the sign; for "3" the pen moves 40 px. The group
                                                    ' counts as s2.Length + 1 units.
                                                    bung = bung + s2.Length * 16 + 24
                                                    bungc = bungc + s2.Length + 1
                                                    ' The overline runs over the last s2.Length × 16 px,
                                                    ' i.e. across the enclosed text but not the sign;
                                                    ' for "3" it covers the final 16 px at yy + 1.
                                                    g.DrawLine(pen1b, xx + bung - s2.Length * 16, yy + 1, xx + bung, yy + 1)
                                                Else
                                                    ' @…@ draws the enclosed text as one string at 16 px
                                                    ' per character, with no decoration. The same
                                                    ' padding rules as & apply, and the closing @ is
                                                    ' required.
                                                    If Strings.Left(st, 1) = "@" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        midasi = st.IndexOf("@")
                                                        s2 = Strings.Left(st, midasi)
                                                        s3 = ""
                                                        For s = 1 To s2.Length + 2
                                                            s3 = s3 & " "
                                                        Next
                                                        st = st.Remove(0, midasi) & s3
                                                        g.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3, yy)
                                                        bung = bung + s2.Length * 16
                                                        bungc = bungc + s2.Length
                                                    Else
                                                        ' ¢…¢ draws the enclosed text like @ and then a
                                                        ' small arc above it. The closing ¢ is required.
                                                        If Strings.Left(st, 1) = "¢" Then
                                                            st = st.Remove(0, 1) & "   "
                                                            midasi = st.IndexOf("¢")
                                                            s2 = Strings.Left(st, midasi)
                                                            s3 = ""
                                                            For s = 1 To s2.Length + 2
                                                                s3 = s3 & " "
                                                            Next
                                                            st = st.Remove(0, midasi) & s3
                                                            g.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3, yy)
                                                            bung = bung + s2.Length * 16
                                                            bungc = bungc + s2.Length
                                                            ' The arc's 24×10 box starts s2.Length × 8 + 8 px
                                                            ' left of the new pen position, centring it over the
                                                            ' text; sweeping 170° from 185° draws only the upper
                                                            ' half of the ellipse. For two characters the box
                                                            ' spans the last 24 of the 32 px just added.
                                                            g.DrawArc(pen1b, xx + bung - s2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                        Else
                                                            ' Æ stacks a + at yy − 2 over a − at yy + 8 to form
                                                            ' a plus-minus sign 17 px wide.
                                                            If Strings.Left(st, 1) = "Æ" Then
                                                                g.DrawString("+", fonttype1, Brushes.Black, xx + bung + 3, yy - 2)
                                                                g.DrawString("-", fonttype1, Brushes.Black, xx + bung + 3, yy + 8)
                                                                bung = bung + 17
                                                                bungc = bungc + 1
                                                            Else
                                                                ' ^ draws a small 2 at body height, the same way ~
                                                                ' and ¡ draw 3 and 4.
                                                                If Strings.Left(st, 1) = "^" Then
                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + bung + 3, yy)
                                                                    bung = bung + 12
                                                                    bungc = bungc + 1
                                                                Else
                                                                    ' Ò and Ó draw a small 2 or 3 12 px higher, at
                                                                    ' numerator height, for an exponent placed after a
                                                                    ' fraction.
                                                                    If Strings.Left(st, 1) = "Ò" Then
                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + bung + 3, yy - 12)
                                                                        bung = bung + 12
                                                                        bungc = bungc + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ó" Then
                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + bung + 3, yy - 12)
                                                                            bung = bung + 12
                                                                            bungc = bungc + 1
                                                                        Else
                                                                            ' #numerator/denominator# draws a stacked fraction.
                                                                            ' Trace for "#2/3#": after dropping # and finding /
                                                                            ' at 1, s2 = "2"; removing "2/" leaves "3#…", so s3
                                                                            ' = "3"; removing "3" leaves the closing #, which
                                                                            ' the bottom of the loop drops. Both / and the
                                                                            ' closing # must follow, or Strings.Left gets −1 and
                                                                            ' throws.
                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                st = st.Remove(0, 1) & "  "
                                                                                midasi = st.IndexOf("/")
                                                                                s2 = Strings.Left(st, midasi)

                                                                                ' Each removal is balanced by appended spaces, so st
                                                                                ' stays at least as long as the passes still to run.
                                                                                st = st.Remove(0, midasi + 1) & "                   　  "
                                                                                midasi = st.IndexOf("#")
                                                                                s3 = Strings.Left(st, midasi)

                                                                                st = st.Remove(0, midasi) & "                    　 "
                                                                                bung = bung + 2
                                                                                ' Shortcut cases: a numerator of "0" draws a single
                                                                                ' 0, and a denominator of "1" draws only the
                                                                                ' numerator at 15 px per character. Any other
                                                                                ' fraction is centred on whichever part is longer.
                                                                                If s2 = "0" Then
                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + bung, yy)
                                                                                    bung = bung + 15
                                                                                    bungc = bungc + 1
                                                                                ElseIf s3 = "1" Then
                                                                                    g.DrawString(s2, fonttype1, Brushes.Black, xx + bung, yy)
                                                                                    bung = bung + s2.Length * 15
                                                                                    bungc = bungc + s2.ToString.Length
                                                                                Else
                                                                                    ' Numerator shorter than denominator: the
                                                                                    ' denominator sets the width and the numerator is
                                                                                    ' shifted right to centre over it.
                                                                                    If s2.ToString.Length < s3.ToString.Length Then
                                                                                        ' 7 px is about half a character for each character
                                                                                        ' of difference: s2 = "1" over s3 = "12" gives bungd
                                                                                        ' = 7.
                                                                                        bungd = (s3.ToString.Length - s2.ToString.Length) * 7
                                                                                        px = xx + bung + 5
                                                                                        rooth = 0
                                                                                        rstart = 0
                                                                                        rend = 0
                                                                                        roff = 0
                                                                                        rcut = 0
                                                                                        For s = 0 To s2.Length - 1
                                                                                            ' A root sign in the numerator moves px 17 px on,
                                                                                            ' sets rooth = 6 to widen the fraction bar and roff
                                                                                            ' = 2 to nudge the denominator right. rstart marks
                                                                                            ' where a roof would begin.
                                                                                            If s2.Substring(s, 1) = "√" Then
                                                                                                g.DrawString("√", fonttype1, Brushes.Black, px + bungd, yy - 12)
                                                                                                rstart = px + 15 + 5
                                                                                                px = px + 15 + 2
                                                                                                rooth = 6
                                                                                                roff = 2

                                                                                                wwx = px
                                                                                                ' wwx is the x just after the sign, without bungd,
                                                                                                ' and wwc counts the characters from the root sign
                                                                                                ' to the end of the numerator, sign included. For
                                                                                                ' "√10", wwc = 3. The roof drawn after this loop
                                                                                                ' uses both values.
                                                                                                wwc = s2.Length - s2.IndexOf("√")

                                                                                            Else
                                                                                                If s2.Substring(s, 1) = "Æ" Then
                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, px + bungd, yy - 14)
                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, px + bungd, yy - 4)
                                                                                                    px = px + 14
                                                                                                Else
                                                                                                    If s2.Substring(s, 1) = "^" Then
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, px + bungd + 4, yy - 12)
                                                                                                        px = px + 10
                                                                                                    Else
                                                                                                        ' Numerator letters use fonttype3 and sit 3 px
                                                                                                        ' higher than other numerator glyphs, matching the
                                                                                                        ' raised lowercase letters in body text.
                                                                                                        If s2.Substring(s, 1) >= "a" And s2.Substring(s, 1) <= "z" Then
                                                                                                            g.DrawString(s2.Substring(s, 1), fonttype3, Brushes.Black, px + bungd, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g.DrawString(s2.Substring(s, 1), fonttype1, Brushes.Black, px + bungd, yy - 12)
                                                                                                        End If
                                                                                                        px = px + 14
                                                                                                    End If
                                                                                                End If
                                                                                                ' After a root, each + or − stores rcut as that
                                                                                                ' sign's start x plus 5 (px has already moved on by
                                                                                                ' 14). Later signs overwrite earlier ones, so the
                                                                                                ' last one seen is kept.
                                                                                                If rooth = 6 Then

                                                                                                    If s2.Substring(s, 1) = "+" Or s2.Substring(s, 1) = "-" Then
                                                                                                        rcut = px + 5 - 14
                                                                                                    End If
                                                                                                End If

                                                                                            End If
                                                                                        Next

                                                                                        ' The roof is drawn whenever the numerator holds a
                                                                                        ' "√". Its length is 15 px per counted character
                                                                                        ' minus 7: wwc = 2 gives 23 px.
                                                                                        If s2.IndexOf("√") >= 0 Then
                                                                                            g.DrawLine(pen1b, wwx + bungd, yy - 11, wwx + bungd + 15 * wwc - 7, yy - 11)
                                                                                        End If


                                                                                        ' Denominator glyphs start at xx + bung + 5 and step
                                                                                        ' 15 px each, below the fraction bar at yy + 13;
                                                                                        ' they are not shifted, because the denominator is
                                                                                        ' the longer part here.
                                                                                        For s = 0 To s3.Length - 1
                                                                                            If s3.Substring(s, 1) >= "a" And s3.Substring(s, 1) <= "z" Then
                                                                                                g.DrawString(s3.Substring(s, 1), fonttype3, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12 - 5 + 2)
                                                                                            Else
                                                                                                If s3.Substring(s, 1) = "^" Then
                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12 + 2)
                                                                                                Else
                                                                                                    ' ß and á draw a root sign 4 px lower than usual,
                                                                                                    ' set kansu, and put an overline at yy + 16 starting
                                                                                                    ' just past the sign: 10 px long for ß and 25 px for
                                                                                                    ' á. At s = 0 the ß line runs from xx + bung + 30 to
                                                                                                    ' + 40.
                                                                                                    If s3.Substring(s, 1) = "ß" Then
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 8)
                                                                                                        kansu = True
                                                                                                        g.DrawLine(pen1b, xx + bung + 15 + 15 * (s + 1), yy + 25 - 9, xx + bung + 15 + 15 * (s + 1) + 10, yy + 25 - 9)
                                                                                                    Else
                                                                                                        If s3.Substring(s, 1) = "á" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 8)
                                                                                                            kansu = True
                                                                                                            g.DrawLine(pen1b, xx + bung + 15 + 15 * (s + 1), yy + 25 - 9, xx + bung + 15 + 15 * (s + 1) + 25, yy + 25 - 9)
                                                                                                        Else
                                                                                                            ' Once kansu is True, from Þ or an earlier root,
                                                                                                            ' denominator glyphs drop 4 px to line up with the
                                                                                                            ' lowered root sign; this persists into later
                                                                                                            ' fractions of the same string.
                                                                                                            If kansu = False Then
                                                                                                                g.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12)
                                                                                                                g.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12)
                                                                                                            Else
                                                                                                                g.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 8)
                                                                                                            End If

                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If

                                                                                        Next


                                                                                        ' Bar length comes from the denominator: three
                                                                                        ' characters give bunsen = 44, a bar from xx + bung
                                                                                        ' + 5 to + 57, and a 56 px pen advance. The fraction
                                                                                        ' counts s3.Length + 1 units.
                                                                                        bunsen = s3.ToString.Length * 13 + 5
                                                                                        g.DrawLine(pen1b, xx + bung + 5, yy + 25 - 12, xx + bung + bunsen + 13, yy + 25 - 12)
                                                                                        bung = bung + bunsen + 7 + 5
                                                                                        bungc = bungc + s3.ToString.Length + 1

                                                                                    Else

                                                                                        ' Numerator at least as long: the numerator is drawn
                                                                                        ' from px without offset, and bungd instead shifts
                                                                                        ' the denominator right, e.g. "12" over "3" gives 7
                                                                                        ' px.
                                                                                        bungd = (s2.ToString.Length - s3.ToString.Length) * 7
                                                                                        px = xx + bung + 5

                                                                                        rooth = 0
                                                                                        rstart = 0
                                                                                        rend = 0
                                                                                        roff = 0
                                                                                        rcut = 0
                                                                                        For s = 0 To s2.Length - 1
                                                                                            If s2.Substring(s, 1) = "√" Then
                                                                                                g.DrawString("√", fonttype1, Brushes.Black, px, yy - 12)
                                                                                                rstart = px + 15 + 5
                                                                                                px = px + 15 + 2
                                                                                                rooth = 6
                                                                                                roff = 2
                                                                                            Else
                                                                                                If s2.Substring(s, 1) = "Æ" Then
                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, px, yy - 14)
                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, px, yy - 4)
                                                                                                    px = px + 14
                                                                                                Else
                                                                                                    If s2.Substring(s, 1) = "^" Then
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, px + 4, yy - 12)
                                                                                                        px = px + 10
                                                                                                    Else
                                                                                                        If s2.Substring(s, 1) >= "a" And s2.Substring(s, 1) <= "z" Then
                                                                                                            g.DrawString(s2.Substring(s, 1), fonttype3, Brushes.Black, px, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g.DrawString(s2.Substring(s, 1), fonttype1, Brushes.Black, px, yy - 12)
                                                                                                        End If
                                                                                                        px = px + 14
                                                                                                    End If
                                                                                                End If
                                                                                                If rooth = 6 Then

                                                                                                    If s2.Substring(s, 1) = "+" Or s2.Substring(s, 1) = "-" Then
                                                                                                        rcut = px + 5 - 14
                                                                                                    End If
                                                                                                End If

                                                                                            End If

                                                                                        Next
                                                                                        ' The roof runs from rstart to just past the
                                                                                        ' numerator, or stops at rcut when a sign followed
                                                                                        ' the root. For "√3+1" from px = P: rstart = P + 20,
                                                                                        ' the + sets rcut = P + 36, and rend = P + 64, so
                                                                                        ' the roof covers only the 3 (P + 20 to P + 36).
                                                                                        If rooth = 6 Then
                                                                                            rend = px + 5
                                                                                            If rend > rcut And rcut > 0 Then
                                                                                                g.DrawLine(pen1b, rstart, yy - 11, rcut, yy - 11)
                                                                                            Else
                                                                                                g.DrawLine(pen1b, rstart, yy - 11, rend, yy - 11)
                                                                                            End If
                                                                                        End If

                                                                                        ' Denominator x adds bungd for centring and roff,
                                                                                        ' which is 2 when the numerator holds a root, to
                                                                                        ' stay under the part after the sign.
                                                                                        For s = 0 To s3.Length - 1
                                                                                            If s3.Substring(s, 1) >= "a" And s3.Substring(s, 1) <= "z" Then
                                                                                                g.DrawString(s3.Substring(s, 1), fonttype3, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 12 - 5 + 2)
                                                                                            Else
                                                                                                If s3.Substring(s, 1) = "^" Then
                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 12 + 2)
                                                                                                Else
                                                                                                    If s3.Substring(s, 1) = "ß" Then
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 8)
                                                                                                        kansu = True
                                                                                                        g.DrawLine(pen1b, xx + bung + 15 + bungd + roff + 15 * (s + 1), yy + 25 - 9, xx + bung + 15 + bungd + roff + 15 * (s + 1) + 10, yy + 25 - 9)
                                                                                                    Else
                                                                                                        If s3.Substring(s, 1) = "á" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 8)
                                                                                                            kansu = True
                                                                                                            g.DrawLine(pen1b, xx + bung + 15 + bungd + roff + 15 * (s + 1), yy + 25 - 9, xx + bung + 15 + bungd + roff + 15 * (s + 1) + 25, yy + 25 - 9)
                                                                                                        Else
                                                                                                            If kansu = False Then
                                                                                                                g.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 12)
                                                                                                            Else
                                                                                                                g.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 8)
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If

                                                                                        Next

                                                                                        ' The bar follows the numerator and grows by rooth:
                                                                                        ' a four-character numerator with a root gives
                                                                                        ' bunsen = 61, a bar from xx + bung + 5 to + 74, and
                                                                                        ' a pen advance of 74 (61 + 7 + 5 + 6 − 5).
                                                                                        bunsen = s2.ToString.Length * 14 + 5
                                                                                        g.DrawLine(pen1b, xx + bung + 5, yy + 25 - 12, xx + bung + bunsen + 7 + rooth, yy + 25 - 12)
                                                                                        bung = bung + bunsen + 7 + 5 + rooth - 5
                                                                                        bungc = bungc + s2.ToString.Length + 1
                                                                                    End If
                                                                                End If
                                                                            Else
                                                                                ' Any other character is drawn as-is in fonttype1 at
                                                                                ' body height.
                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + bung, yy)
                                                                                ' Single-byte glyphs (character count equals
                                                                                ' Shift_JIS byte count) take 14 px and 1 unit.
                                                                                ' Multi-byte glyphs take 28 px and 2 units, except a
                                                                                ' multi-byte ° that advances only 12 px while still
                                                                                ' counting 2 units.
                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                    bung = bung + 14
                                                                                    bungc = bungc + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                        bung = bung + 12
                                                                                    Else
                                                                                        bung = bung + 28
                                                                                    End If

                                                                                    bungc = bungc + 2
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
            ' Wraps after su full-width characters (su × 2 units) or when the pen passes 27 px per
            ' character. With su = 35 a line breaks once bungc reaches 70 or bung exceeds 945 px;
            ' the pixel test catches lines of wide markers that count few units.
            If bungc >= su * 2 Or bung > 27 * su Then
                ' The current character is still at position 1, so Mid(st, 2, 1) is the next one.
                ' Closing punctuation is pulled onto the end of the current line so that no
                ' wrapped line starts with it. It is drawn past the limit and not counted.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + bung, yy)
                    ' Appending a space and removing the current character here, with the usual
                    ' removal below then taking the punctuation, consumes two characters in one
                    ' pass while keeping st long enough for the fixed loop count.
                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                gyoumatu = bung
                bungc = 0
                ' The next line starts 40 px lower, and the pen goes back to xx because bung is
                ' measured from it.
                yy = yy + bai
                bung = 0

            End If
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap is per call, so it is released here; the shared g and img stay alive
        ' for later calls.
        gc1.Dispose() : pic1.Dispose()


    End Sub

    ''' <summary>
    ''' Same character-by-character layout as gyou2, with the same markers, widths, padding and wrap
    ''' rule, but it draws onto img3 through g3. Denominators here only tell lowercase letters from
    ''' other glyphs, and there is no Þ/Ý switch or kansu flag.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i As Integer
        Dim bung As Integer
        Dim bungc As Integer
        Dim bungd As Integer
        Dim bunsen As Integer
        Dim midasi As Integer
        Dim gyoumatu As Integer
        Dim bai As Integer
        Dim px As Integer
        Dim rooth As Integer
        Dim rstart As Integer
        Dim rend As Integer
        Dim rcut As Integer
        Dim roff As Integer
        Dim s As Integer
        Dim s2 As String
        Dim s3 As String
        Dim pic1 As New Bitmap(50, 100)
        Dim gc1 As Graphics = Graphics.FromImage(pic1)

        bai = 40
        yy = 12 + yy

        bung = 0
        bungc = 0
        ' As in gyou2, the bound is fixed at entry and the paired markers pad st with spaces so
        ' every pass can remove one character.
        For i = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + bung, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    bung = bung + 22
                Else
                    bung = bung + 15
                End If

                bungc = bungc + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + bung + 3, yy)
                    bung = bung + 12
                    bungc = bungc + 1
                Else
                    If Strings.Left(st, 1) = "¡" Then
                        g3.DrawString("4", fonttype2, Brushes.Black, xx + bung + 3, yy)
                        bung = bung + 12
                        bungc = bungc + 1
                    Else
                        ' The stretched-bracket markers blank a 50×200 area of img3 with pic1's
                        ' white background before later glyphs are drawn over it.
                        If Strings.Left(st, 1) = "Í" Then
                            gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            gc1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            g3.DrawImage(pic1, xx + bung + 5, yy - 12, 50, 200)
                            bung = bung + 11
                            bungc = bungc + 1
                        Else
                            If Strings.Left(st, 1) = "Ì" Then
                                gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                gc1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                g3.DrawImage(pic1, xx + bung + 3, yy - 12, 50, 200)
                                bung = bung + 14 - 5 + 3
                                bungc = bungc + 1
                            Else
                                If Strings.Left(st, 1) = "Ú" Then
                                    gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    gc1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                    g3.DrawImage(pic1, xx + bung + 5, yy - 12, 50, 200)
                                    bung = bung + 11
                                    bungc = bungc + 1
                                Else
                                    If Strings.Left(st, 1) = "Ù" Then
                                        gc1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gc1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                        g3.DrawImage(pic1, xx + bung + 3, yy - 12, 50, 200)
                                        bung = bung + 14 - 5 + 3
                                        bungc = bungc + 1
                                    Else
                                        ' Root, @ and ¢ groups need their closing marker just like
                                        ' in gyou2; a missing one makes Strings.Left throw.
                                        If Strings.Left(st, 1) = "&" Then
                                            st = st.Remove(0, 1) & "   "
                                            midasi = st.IndexOf("&")
                                            s2 = Strings.Left(st, midasi)
                                            s3 = ""
                                            For s = 1 To s2.Length + 2
                                                s3 = s3 & " "
                                            Next
                                            st = st.Remove(0, midasi) & s3
                                            g3.DrawString("√", fonttype1, Brushes.Black, xx + bung + 3, yy)
                                            g3.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3 + 19, yy)
                                            bung = bung + s2.Length * 16 + 24
                                            bungc = bungc + s2.Length + 1
                                            g3.DrawLine(pen1b, xx + bung - s2.Length * 16, yy + 1, xx + bung, yy + 1)
                                        Else
                                            If Strings.Left(st, 1) = "@" Then
                                                st = st.Remove(0, 1) & "   "
                                                midasi = st.IndexOf("@")
                                                s2 = Strings.Left(st, midasi)
                                                s3 = ""
                                                For s = 1 To s2.Length + 2
                                                    s3 = s3 & " "
                                                Next
                                                st = st.Remove(0, midasi) & s3
                                                g3.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3, yy)
                                                bung = bung + s2.Length * 16
                                                bungc = bungc + s2.Length
                                            Else
                                                If Strings.Left(st, 1) = "¢" Then
                                                    st = st.Remove(0, 1) & "   "
                                                    midasi = st.IndexOf("¢")
                                                    s2 = Strings.Left(st, midasi)
                                                    s3 = ""
                                                    For s = 1 To s2.Length + 2
                                                        s3 = s3 & " "
                                                    Next
                                                    st = st.Remove(0, midasi) & s3
                                                    g3.DrawString(s2, fonttype1, Brushes.Black, xx + bung + 3, yy)
                                                    bung = bung + s2.Length * 16
                                                    bungc = bungc + s2.Length
                                                    g3.DrawArc(pen1b, xx + bung - s2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                Else
                                                    If Strings.Left(st, 1) = "Æ" Then
                                                        g3.DrawString("+", fonttype1, Brushes.Black, xx + bung + 3, yy - 2)
                                                        g3.DrawString("-", fonttype1, Brushes.Black, xx + bung + 3, yy + 8)
                                                        bung = bung + 17
                                                        bungc = bungc + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "^" Then
                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + bung + 3, yy)
                                                            bung = bung + 12
                                                            bungc = bungc + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ò" Then
                                                                g3.DrawString("2", fonttype2, Brushes.Black, xx + bung + 3, yy - 12)
                                                                bung = bung + 12
                                                                bungc = bungc + 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ó" Then
                                                                    g3.DrawString("3", fonttype2, Brushes.Black, xx + bung + 3, yy - 12)
                                                                    bung = bung + 12
                                                                    bungc = bungc + 1
                                                                Else
                                                                    ' Fraction parsing is identical to gyou2: #
                                                                    ' numerator / denominator #, with the same 0 and 1
                                                                    ' shortcuts.
                                                                    If Strings.Left(st, 1) = "#" Then
                                                                        st = st.Remove(0, 1) & "  "
                                                                        midasi = st.IndexOf("/")
                                                                        s2 = Strings.Left(st, midasi)

                                                                        st = st.Remove(0, midasi + 1) & "                   　  "
                                                                        midasi = st.IndexOf("#")
                                                                        s3 = Strings.Left(st, midasi)

                                                                        st = st.Remove(0, midasi) & "                    　 "
                                                                        bung = bung + 2
                                                                        If s2 = "0" Then
                                                                            g3.DrawString("0", fonttype1, Brushes.Black, xx + bung, yy)
                                                                            bung = bung + 15
                                                                            bungc = bungc + 1
                                                                        ElseIf s3 = "1" Then
                                                                            g3.DrawString(s2, fonttype1, Brushes.Black, xx + bung, yy)
                                                                            bung = bung + s2.Length * 15
                                                                            bungc = bungc + s2.ToString.Length
                                                                        Else
                                                                            If s2.ToString.Length < s3.ToString.Length Then

                                                                                bungd = (s3.ToString.Length - s2.ToString.Length) * 7
                                                                                px = xx + bung + 5

                                                                                rooth = 0
                                                                                rstart = 0
                                                                                rend = 0
                                                                                roff = 0
                                                                                rcut = 0
                                                                                For s = 0 To s2.Length - 1
                                                                                    If s2.Substring(s, 1) = "√" Then
                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, px + bungd, yy - 12)
                                                                                        rstart = px + 15 + 5
                                                                                        px = px + 15 + 2
                                                                                        rooth = 6
                                                                                        roff = 2
                                                                                    Else
                                                                                        If s2.Substring(s, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, px + bungd, yy - 14)
                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, px + bungd, yy - 4)
                                                                                            px = px + 14
                                                                                        Else
                                                                                            If s2.Substring(s, 1) = "^" Then
                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, px + bungd + 4, yy - 12)
                                                                                                px = px + 10
                                                                                            Else
                                                                                                If s2.Substring(s, 1) >= "a" And s2.Substring(s, 1) <= "z" Then
                                                                                                    g3.DrawString(s2.Substring(s, 1), fonttype3, Brushes.Black, px + bungd, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(s2.Substring(s, 1), fonttype1, Brushes.Black, px + bungd, yy - 12)
                                                                                                End If
                                                                                                px = px + 14
                                                                                            End If
                                                                                        End If
                                                                                        If rooth = 6 Then

                                                                                            If s2.Substring(s, 1) = "+" Or s2.Substring(s, 1) = "-" Then
                                                                                                rcut = px + 5 - 14
                                                                                            End If
                                                                                        End If

                                                                                    End If
                                                                                Next

                                                                                ' Denominator characters are drawn at yy + 11, or 5
                                                                                ' px higher for lowercase letters; ^, ß and á get no
                                                                                ' special treatment here.
                                                                                For s = 0 To s3.Length - 1
                                                                                    If s3.Substring(s, 1) >= "a" And s3.Substring(s, 1) <= "z" Then
                                                                                        g3.DrawString(s3.Substring(s, 1), fonttype3, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12 - 5 + 2)
                                                                                    Else
                                                                                        g3.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + 15 * s, yy + 23 - 12)
                                                                                    End If

                                                                                Next


                                                                                bunsen = s3.ToString.Length * 13 + 5
                                                                                g3.DrawLine(pen1b, xx + bung + 5, yy + 25 - 12, xx + bung + bunsen + 13, yy + 25 - 12)
                                                                                bung = bung + bunsen + 7 + 5
                                                                                bungc = bungc + s3.ToString.Length + 1

                                                                            Else

                                                                                bungd = (s2.ToString.Length - s3.ToString.Length) * 7
                                                                                px = xx + bung + 5

                                                                                rooth = 0
                                                                                rstart = 0
                                                                                rend = 0
                                                                                roff = 0
                                                                                rcut = 0
                                                                                For s = 0 To s2.Length - 1
                                                                                    If s2.Substring(s, 1) = "√" Then
                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, px, yy - 12)
                                                                                        rstart = px + 15 + 5
                                                                                        px = px + 15 + 2
                                                                                        rooth = 6
                                                                                        roff = 2
                                                                                    Else
                                                                                        If s2.Substring(s, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, px, yy - 14)
                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, px, yy - 4)
                                                                                            px = px + 14
                                                                                        Else
                                                                                            If s2.Substring(s, 1) = "^" Then
                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, px + 4, yy - 12)
                                                                                                px = px + 10
                                                                                            Else
                                                                                                If s2.Substring(s, 1) >= "a" And s2.Substring(s, 1) <= "z" Then
                                                                                                    g3.DrawString(s2.Substring(s, 1), fonttype3, Brushes.Black, px, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(s2.Substring(s, 1), fonttype1, Brushes.Black, px, yy - 12)
                                                                                                End If

                                                                                                px = px + 14
                                                                                            End If
                                                                                        End If
                                                                                        If rooth = 6 Then

                                                                                            If s2.Substring(s, 1) = "+" Or s2.Substring(s, 1) = "-" Then
                                                                                                rcut = px + 5 - 14
                                                                                            End If
                                                                                        End If

                                                                                    End If

                                                                                Next
                                                                                ' The roof length logic matches gyou2: it stops at
                                                                                ' the last + or − after the root when one exists.
                                                                                If rooth = 6 Then
                                                                                    rend = px + 5
                                                                                    If rend > rcut And rcut > 0 Then
                                                                                        g3.DrawLine(pen1b, rstart, yy - 11, rcut, yy - 11)
                                                                                    Else
                                                                                        g3.DrawLine(pen1b, rstart, yy - 11, rend, yy - 11)
                                                                                    End If
                                                                                End If

                                                                                For s = 0 To s3.Length - 1
                                                                                    If s3.Substring(s, 1) >= "a" And s3.Substring(s, 1) <= "z" Then
                                                                                        g3.DrawString(s3.Substring(s, 1), fonttype3, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 12 - 5 + 2)
                                                                                    Else

                                                                                        g3.DrawString(s3.Substring(s, 1), fonttype1, Brushes.Black, xx + bung + 5 + bungd + roff + 15 * s, yy + 23 - 12)
                                                                                    End If

                                                                                Next

                                                                                bunsen = s2.ToString.Length * 14 + 5
                                                                                g3.DrawLine(pen1b, xx + bung + 5, yy + 25 - 12, xx + bung + bunsen + 7 + rooth, yy + 25 - 12)
                                                                                bung = bung + bunsen + 7 + 5 + rooth - 5
                                                                                bungc = bungc + s2.ToString.Length + 1
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + bung, yy)
                                                                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                            bung = bung + 14
                                                                            bungc = bungc + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "°" Then
                                                                                bung = bung + 12
                                                                            Else
                                                                                bung = bung + 28
                                                                            End If

                                                                            bungc = bungc + 2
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
            ' Same wrap test and punctuation pull-up as gyou2, applied to img3.
            If bungc >= su * 2 Or bung > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + bung, yy)
                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                gyoumatu = bung
                bungc = 0
                yy = yy + bai
                bung = 0

            End If
            st = st.Remove(0, 1)
        Next
        gc1.Dispose() : pic1.Dispose()


    End Sub


    ''' <summary>
    ''' Any click on the preview asks, in Japanese, whether to copy it to the clipboard. What is
    ''' copied is PictureBox1's image, i.e. the 610×908 canvas, not the full-size img.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim dr As DialogResult

        dr = MessageBox.Show("クリックボードにコピーしますか？", "",
                     MessageBoxButtons.YesNo,
                     MessageBoxIcon.Information)

        If dr = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub

    ''' <summary>
    ''' Builds the whole worksheet once per load: decides the heading wording and font set from
    ''' Form5's controls, copies the problem arrays, draws headings and 30 rows on img, then scales
    ''' the result into the preview.
    ''' </summary>
    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim seki As String
        Dim hyou As String
        Dim i As Integer
        Dim k As Integer

        Dim s(7) As String

        Dim seki1 As Boolean

        seki1 = False
        ' s is declared with eight slots and then replaced by a seven-element array, so the loops
        ' below index 0 to 6.
        s = {"I1", "I2", "I3", "I4", "I5", "I6", "I7"}

        For i = 0 To 6

            ' seki1 becomes True when any of Form5's ComboBox16 to ComboBox30 holds one of I1 to
            ' I7. It only selects the wording of the second heading.
            If Form5.ComboBox16.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox17.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox18.Text = s(i) Then
                seki1 = True
            End If
        Next

        For i = 0 To 6

            If Form5.ComboBox19.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox20.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox21.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox22.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox23.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox24.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox25.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox26.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox27.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox28.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox29.Text = s(i) Then
                seki1 = True
            End If
        Next
        For i = 0 To 6

            If Form5.ComboBox30.Text = s(i) Then
                seki1 = True
            End If
        Next

        ' RadioButton1 picks the bold font set; otherwise the regular set is used. These
        ' assignments must come before the first gyou2 call.
        If Form5.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb

        Else

            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
        End If

        ' Only indices 1 to 100 are copied from Form5's default instance, so Form5's arrays need
        ' at least 101 elements.
        For i = 1 To 100
            monkota(i) = Form5.monkota(i)
            monkotas(i) = Form5.monkotas(i)
            mondai(i) = Form5.mondai(i)
            za(i) = Form5.za(i)
        Next

        ' A new Bitmap starts fully transparent. The white fill gives the preview, the print and
        ' the clipboard copy an opaque background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        seki = "　次の式を計算しなさい。"
        hyou = "１."
        ' The first heading is drawn in one call with su = 20, so it wraps after 40 units or 540
        ' px.
        gyou2(0, 0, hyou & seki, 20)

        ' The right heading draws its number at x = 650 and its text in a separate call at x =
        ' 692, so a wrapped line continues under the text rather than under the number.
        gyou2(650, 0, "２.", 21)
        If seki1 = True Then
            seki = "　次の式で，方程式の解や比例式の値を求めなさい。"
        Else
            seki = "　次の式の方程式の解を求めなさい。"
        End If
        gyou2(692, 0, seki, 21)


        ' Rows are 121 px tall, starting at y = 121k − 40: row 1 begins at 81 and row 15 at 1775.
        ' k = 1–15 fill the left half, and k = 16–30 fill the right half at the same heights,
        ' labelled (1) to (15) again.
        For k = 1 To 30

            If k <= 15 Then
                ' When za is empty for both k and k + 30, the row is the problem on one line and
                ' its answer 50 px below; otherwise it uses the two-block layout.
                If za(k) = "" And za(k + 30) = "" Then
                    ' Two-digit labels start 14 px further left (36 instead of 50). "(10) " is one
                    ' half-width character, 14 px, wider than "(1) ", so the problem text lines up
                    ' across rows.
                    If k > 9 Then
                        gyou2(36, 121 * k - 40, "(" & k.ToString & ") " & mondai(k), 35)

                        ' The answer line is indented by four spaces (56 px) before the "=".
                        gyou2(36, 121 * k - 40 + 50, "    =" & monkotas(k), 35)
                    Else
                        gyou2(50, 121 * k - 40, "(" & k.ToString & ") " & mondai(k), 35)

                        gyou2(50, 121 * k - 40 + 50, "    =" & monkotas(k), 35)
                    End If
                Else
                    If k > 9 Then
                        gyou2(36, 121 * k - 40, "(" & k.ToString & ") ", 25)
                    Else
                        gyou2(50, 121 * k - 40, "(" & k.ToString & ") ", 25)
                    End If
                    gyou2(156, 121 * k - 40, mondai(k + 30), 25)
                    gyou2(156, 121 * k - 40 + 25, mondai(k + 60), 25)
                    g.DrawLine(pen1b, 120, 121 * k + 25, 280, 121 * k + 25)
                    gyou2(120, 121 * k - 40 + 25, za(k), 25)
                    gyou2(142, 121 * k - 40 + 50, " " & monkotas(k), 25)

                    gyou2(406, 121 * k - 40, mondai(k + 30), 25)
                    gyou2(406, 121 * k - 40 + 25, mondai(k + 60), 25)
                    g.DrawLine(pen1b, 370, 121 * k + 25, 530, 121 * k + 25)
                    gyou2(370, 121 * k - 40 + 25, za(k + 30), 25)
                    gyou2(392, 121 * k - 40 + 50, " " & monkotas(k + 30), 25)
                End If
            Else
                ' Right-column rows use the same one-/two-digit offsets relative to the divider:
                ' 650 + 50 = 700 and 650 + 36 = 686. Their answer line carries no "=".
                If k - 15 > 9 Then
                    gyou2(686, 121 * (k - 15) - 40, "(" & (k - 15).ToString & ") " & mondai(k), 35)

                    gyou2(686, 121 * (k - 15) - 40 + 50, "    " & monkotas(k), 35)
                Else
                    gyou2(700, 121 * (k - 15) - 40, "(" & (k - 15).ToString & ") " & mondai(k), 35)

                    gyou2(686, 121 * (k - 15) - 40 + 50, "    " & monkotas(k), 35)
                End If

            End If


        Next k

        ' This pass draws every row again as problem and answer on one line, after blanking the
        ' rows of the first pass below the headings (row 1 starts at y = 81). Its right column is
        ' labelled 16 to 30.
        If monnum = 10 Then
            ' The blanking rectangle reaches past the bitmap's bottom edge; drawing is clipped to
            ' img, so it simply clears everything below the headings.
            g.FillRectangle(Brushes.White, 0, 81, img.Width, img.Height)
            For k = 1 To 30

                If k <= 15 Then

                    If k > 9 Then
                        gyou2(36, 121 * k - 40, "(" & k.ToString & ") " & mondai(k) & " =" & monkotas(k), 35)
                    Else
                        gyou2(50, 121 * k - 40, "(" & k.ToString & ") " & mondai(k) & " =" & monkotas(k), 35)
                    End If

                Else

                    ' Labels 16 to 30 are all two digits, so the right column always starts at
                    ' 686, the two-digit position.
                    gyou2(686, 121 * (k - 15) - 40, "(" & k.ToString & ") " & mondai(k) & " =" & monkotas(k), 35)
                End If


            Next k

        End If

        ' The divider at x = 650 separates the halves: the left column ends before it and the
        ' right headings start on it. It runs from just under the headings (y = 50) almost to the
        ' bottom edge.
        g.DrawLine(pen1b, 650, 50, 650, 1910)

        ' The full worksheet is scaled by about 0.469 on both axes into canvas, so the preview
        ' keeps img's proportions.
        gc.DrawImage(img, 0, 0, 610, 908)
        ' canvas is what PictureBox1 shows and what the click handler copies; img keeps the
        ' full-size version for printing.
        PictureBox1.Image = canvas

    End Sub
End Class
