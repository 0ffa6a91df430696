Imports System.Drawing.Printing

''' <summary>
''' Builds one printable worksheet image when the form loads. Form6_Load copies problem text from
''' Form5, chooses fonts, and lays out the headings and up to thirty problems by calling gyou2,
''' which draws onto the field bitmap img through g. PictureBox1 displays img, Button1 prints it
''' through pd_PrintPage, and a click on the picture copies it to the clipboard. gyou23 and kakko
''' follow the same drawing rules but target img3 through g3 instead of the sheet.
''' </summary>
Public Class Form6
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet bitmap matches PictureBox1's 1300 x 1935 size, so it is shown at 1:1.
    ''' </summary>
    Dim img As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Every drawing call that lands on the sheet goes through this Graphics: gyou2, gkakko and
    ''' Form6_Load. Inside gyou2 the name g still means this field, because that method calls its
    ''' scratch Graphics gimg. gkakko and gyou23 declare a local g, so they reach the sheet only
    ''' through Me.g or not at all.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the target of g3, which kakko and gyou23 draw on.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' g3 is created once with the form and stays bound to img3. kakko and gyou23 both draw into it
    ''' and nothing in this form clears it, so successive calls pile up on the same 300 x 600
    ''' bitmap.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' The fonts are created once per form and shared by every draw call. Of these, only fnt, fntb,
    ''' fntt, fnttb, fntcc and fntccb are ever assigned to the fonttype fields; fntc is used
    ''' directly by kakko and gkakko.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the regular main-text face and fntb is its bold twin. Form6_Load puts one of them
    ''' into fonttype1, depending on Form5's RadioButton1.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc, at 26 pt, supplies the brace glyph that kakko and gkakko render into a scratch bitmap
    ''' and then stretch vertically.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the regular and bold italic Times choices for fonttype3, the face used
    ''' for the lowercase letters a to z.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt and fnttb, at 12 pt, are the choices for fonttype2, the small face for the digits drawn
    ''' by the ~, ¡, ^, Ò and Ó markers and by ^ inside fractions.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b, one pixel wide and black, draws every fraction bar, root overbar and arc in gyou2 and
    ''' gyou23, and also the answer rules and the column divider in Form6_Load.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New System.Random
    ''' <summary>
    ''' monkota, monkotas and mondai are filled once at load from Form5, at indices 1 to 100 only.
    ''' Slot 0 stays Nothing, and mondai's slots 101 to 120 are not filled here.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(k) is the one-line text for problem k. For a split left-column problem, mondai(k +
    ''' 30) and mondai(k + 60) are its two text lines, so k up to 15 reads indices up to 75.
    ''' </summary>
    Public mondai(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Form6_Load from the RadioButton1 choice; Nothing until then.
    ''' </summary>
    Dim fonttype1 As Font
    ''' <summary>
    ''' Set together with fonttype1 in Form6_Load. gyou2 and gyou23 pass it to DrawString for the
    ''' small power digits, so it must be set before either of them runs.
    ''' </summary>
    Dim fonttype2 As Font
    ''' <summary>
    ''' Italic face for the lowercase letters a to z in gyou2 and gyou23, both on the main line and
    ''' inside fractions; it is set only in Form6_Load.
    ''' </summary>
    Dim fonttype3 As Font
    ''' <summary>
    ''' Counts Shift_JIS bytes, so a full-width character counts 2 and a half-width one counts 1.
    ''' gyou2 and gyou23 use this to tell character widths apart. .NET Framework provides Shift_JIS
    ''' directly; on .NET Core and later, GetEncoding needs CodePagesEncodingProvider registered
    ''' first.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        ' 全角を確実に2バイトとして取得するため、
        ' エンコードはシフトJISを用いる

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    '2バイト文字対応Right
    Public Shared Function sRight(ByVal stTarget As String, _
                                  ByVal iLength As Integer) As String

        '引数で指定された文字列の長さ
        If iLength <= stTarget.Length Then
            ' Counts .NET characters, not bytes. An iLength larger than the string returns the
            ' whole string; a negative one makes Substring throw.
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    '2バイト文字対応Left
    Public Shared Function sLeft(ByVal stTarget As String, _
                                 ByVal iLength As Integer) As String
        ' Counts .NET characters, not bytes. An iLength larger than the string returns the whole
        ' string; a negative one makes Substring throw.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' For k from 1 to 15, za(k) and za(k + 30) hold the values drawn under the left and right
    ''' rules of a split problem. If either one is non-empty, Form6_Load lays that problem out in
    ''' two halves instead of one line.
    ''' </summary>
    Public za(100) As String
    ''' <summary>
    ''' The print dialog comes first, then page setup. Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Print runs the whole job before it returns, so the PrintPage handler attached here stays
        ' in place for every page the job raises.
        Dim pd As New PrintDocument

        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        ' Both dialogs work on the same pd. The print dialog edits its printer settings and the
        ' page setup dialog edits its default page settings, and Print uses both.
        Dim pdlg As New PrintDialog
        pdlg.Document = pd
        Dim pset As New PageSetupDialog
        ' Once Document is assigned, pset.PageSettings is the document's default page settings.
        ' The margins set next are therefore the ones pd prints with, unless the user changes them
        ' in the dialog.
        pset.Document = pd
        'PageSidupDialogの初期値を設定
        pset.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on every side. They are
        ' set before the dialog opens so it shows them as its defaults.
        pset.PageSettings.Margins.Bottom = 150
        pset.PageSettings.Margins.Right = 150
        pset.PageSettings.Margins.Left = 150
        If pdlg.ShowDialog = DialogResult.OK Then
            If pset.ShowDialog = DialogResult.OK Then
                ' Print raises PrintPage for the first page, and pd_PrintPage sets HasMorePages to
                ' False each time, so every job has exactly one page.
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole sheet image stretched into the margin rectangle. The sheet always fits on a
    ''' single page, and its aspect ratio follows the margins, not the bitmap. PictureBox1.Image is
    ''' set only in Form6_Load.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' MarginBounds is the paper size less the margins, in hundredths of an inch. For example,
        ' A4 at 827 x 1169 with 150 on every side gives 527 x 869, a width-to-height ratio of
        ' about 0.61. The sheet's 1300 / 1935 is about 0.67, so the printed sheet comes out
        ' narrower in proportion.
        Dim rc As Rectangle = e.MarginBounds 'ピクチャーボックスの内容を用紙に合わせて印刷
        ' PictureBox1.Image is the same img bitmap that Form6_Load drew, so the print shows the
        ' sheet exactly as drawn. If Image were Nothing, DrawImage would throw.
        e.Graphics.DrawImage(PictureBox1.Image, rc)

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Renders "{" into a 30 x 60 opaque white scratch bitmap and stretches it onto img3 through g3
    ''' at height bai. It is shifted 10 px left and 13 px up to align the glyph.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)

        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The source is the whole 30 x 60 scratch and the destination is 30 x bai, so only the
        ' height scales. For example, bai = 120 doubles the brace and covers x from xx - 10 to xx
        ' + 20 and y from yy - 13 to yy + 107 on img3. bai = 60 draws it at natural size.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose() : img.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but drawn onto the sheet. Me.g is needed because the local g shadows the
    ''' field.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)

        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Same stretch as in kakko. For example, bai = 180 triples the 60 px cell, paints white
        ' over the strip from x xx - 10 to xx + 20 and y yy - 13 to yy + 167 on the sheet, and
        ' leaves a tall brace there.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose() : img.Dispose()
    End Sub
    '文字列長に応じて幅可変
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Draws marked-up text onto the sheet bitmap through g, starting at (xx, yy). Each new
        ' line is 40 px lower. su is the line width in full-width characters: a line breaks once
        ' gyousu reaches su*2 half-width units or ww passes 27*su px. For example, su = 35 gives
        ' 70 units or 945 px. fonttype1 to fonttype3 must already be set by Form6_Load, otherwise
        ' DrawString receives Nothing.
        Dim ww As Integer
        ' goukei keeps the numerator x just after the last √ seen in the shorter-numerator layout.
        ' That root's overbar starts there, shifted right by the centring offset i.
        Dim goukei As Integer
        ' siz is the fixed 40 px step between wrapped lines. siz2 is the character count that
        ' sizes a numerator root's overbar.
        Dim siz As Integer
        Dim siz2 As Integer
        ' gyousu counts half-width units on the current line, with full-width characters adding 2.
        ' The wrap test compares it with su * 2 and resets it to 0 on every new line.
        Dim gyousu As Integer
        ' yy5 is the running x inside a numerator. It starts 5 px right of the fraction's left
        ' edge and grows by each numerator glyph's advance.
        Dim yy5 As Integer
        ' This local img hides the sheet bitmap field of the same name. That does no harm, because
        ' the sheet is reached only through the field g, which stays visible here.
        Dim img As New Bitmap(50, 100)
        Dim gimg As Graphics = Graphics.FromImage(img)
        ' naka starts False on every call and then carries across characters and fractions within
        ' the call. It is set by Þ or by a ß or á in a denominator, and cleared only by Ý.
        Dim naka As Boolean = False
        Dim i As Integer
        Dim k As Integer
        ' type holds the index returned by IndexOf while a marker's body is being cut out. It is
        ' reused for each & , @, ¢ and # group.
        Dim type As Integer
        Dim stdom1 As String
        Dim stdom2 As String
        Dim st1 As String
        Dim st2 As String

        ' With rows 121 px apart in Form6_Load, three 40 px lines fit in one problem row before
        ' running into the next row.
        siz = 40 'gyou2
        ' Every line, including the first, is drawn 12 px below the given yy.
        yy = 12 + yy 'gyou2
        ww = 0
        gyousu = 0
        Dim j As Integer
        ' yy1 is the loop index over numerator or denominator characters. yy2, yy3, yy4, yy6 and
        ' yy8 are root-overbar positions and offsets, reset to 0 at the start of each stacked
        ' fraction so values from one fraction never reach the next.
        Dim yy1 As Integer
        Dim yy2 As Integer
        Dim yy3 As Integer
        Dim yy4 As Integer
        Dim yy6 As Integer
        Dim yy8 As Integer
        ' The loop count is fixed at the starting length of st, and each pass removes one
        ' character at 609, whatever was drawn. Multi-character markers consume their body in one
        ' pass and append spaces, so st never runs empty before the last pass. The trailing spaces
        ' are then drawn as blanks.
        For j = 1 To st.Length
            ' Þ and Ý switch naka on and off. naka only lowers later denominator glyphs of a
            ' stacked fraction by 4 px (yy - 8 instead of yy - 12). These markers take a pass but
            ' add no width.
            If Strings.Left(st, 1) = "Þ" Then
                naka = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    naka = False
                Else

                    ' Lowercase letters are drawn in fonttype3, the italic Times set, raised 4 px.
                    ' Each is 15 px wide (m and w are 22 px) and counts one half-width unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then
                        ' The letter is drawn at xx + ww with no extra left gap, unlike the digit
                        ' markers, which add 3 px before the glyph.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ww, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ww = ww + 15 + 7
                        Else
                            ww = ww + 15
                        End If
                        gyousu = gyousu + 1
                    Else
                        ' ~, ¡ and ^ draw a small 3, 4 or 2 in fonttype2 on the text line itself.
                        ' Ò and Ó draw 2 and 3 raised by 12 px. All of these are 12 px wide.
                        If Strings.Left(st, 1) = "~" Then
                            ' The 3 px gap and 12 px advance are the same for ~, ¡ and ^, so each
                            ' power digit adds one unit to gyousu, like a half-width character,
                            ' but 2 px less width.
                            g.DrawString("3", fonttype2, Brushes.Black, xx + ww + 3, yy)
                            ww = ww + 12
                            gyousu = gyousu + 1
                        Else
                            If Strings.Left(st, 1) = "¡" Then
                                g.DrawString("4", fonttype2, Brushes.Black, xx + ww + 3, yy)
                                ww = ww + 12
                                gyousu = gyousu + 1
                            Else
                                If Strings.Left(st, 1) = "Í" Then
                                    ' The bracket is rendered into the 50 x 100 scratch bitmap and
                                    ' stretched to 50 x 200, doubling its height so it can span a
                                    ' stacked fraction. The scratch is opaque white, so the whole
                                    ' 50 x 200 block covers whatever was already drawn there;
                                    ' glyphs drawn later to the right are unaffected. The negative
                                    ' x offset trims the glyph's left bearing.
                                    gimg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    gimg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                    ' The doubled bracket's top is at yy - 12, level with the
                                    ' numerator glyphs. Its 200 px height spans the denominator at
                                    ' yy + 11 and runs far below it.
                                    g.DrawImage(img, xx + ww + 5, yy - 12, 50, 200)
                                    ww = ww + 11
                                    gyousu = gyousu + 1
                                Else
                                    If Strings.Left(st, 1) = "Ì" Then
                                        gimg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gimg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                        g.DrawImage(img, xx + ww + 3, yy - 12, 50, 200)
                                        ' Closing brackets advance 12 px (14 - 5 + 3); opening
                                        ' ones advance 11 px.
                                        ww = ww + 14 - 5 + 3
                                        gyousu = gyousu + 1
                                    Else

                                        ' Ú and Ù are the brace counterparts of Í and Ì, with the
                                        ' same scratch fill, glyph offsets, stretch to 50 x 200
                                        ' and advances of 11 and 12 px.
                                        If Strings.Left(st, 1) = "Ú" Then
                                            gimg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            gimg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                            g.DrawImage(img, xx + ww + 5, yy - 12, 50, 200)
                                            ww = ww + 11
                                            gyousu = gyousu + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ù" Then
                                                gimg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gimg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                g.DrawImage(img, xx + ww + 3, yy - 12, 50, 200)
                                                ww = ww + 14 - 5 + 3
                                                gyousu = gyousu + 1
                                            Else
                                                ' &body& draws a root sign with body under an
                                                ' overbar. body is drawn 19 px right of the sign.
                                                ' The advance is 16 px per character plus 24, and
                                                ' the bar covers the last len*16 px. For example,
                                                ' "12" advances 56 px with a 32 px bar. If the
                                                ' closing & is missing, IndexOf returns -1 and Left
                                                ' throws.
                                                If Strings.Left(st, 1) = "&" Then  'wurudasi
                                                    ' Trace for st = "&12&+1". This step leaves "12&+1
                                                    ' ", IndexOf gives type = 2, and stdom1 = "12".
                                                    ' Cutting type characters and adding four spaces
                                                    ' leaves "&+1" followed by seven spaces, and the
                                                    ' closing & is then removed at the end of the pass.
                                                    st = st.Remove(0, 1) + "   "
                                                    type = st.IndexOf("&")
                                                    stdom1 = Strings.Left(st, type)
                                                    stdom2 = ""
                                                    ' The pad has two more spaces than the body, so a
                                                    ' body of n characters adds n + 2 spaces on top of
                                                    ' the three already appended.
                                                    For k = 1 To stdom1.Length + 2
                                                        stdom2 = stdom2 + " "
                                                    Next
                                                    ' The cut stops at the closing marker rather than
                                                    ' past it, leaving the marker for the removal at
                                                    ' 609. The added spaces make up for the body taken
                                                    ' out in this one pass.
                                                    st = st.Remove(0, type) + stdom2
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + ww + 3, yy)
                                                    g.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3 + 19, yy)
                                                    ' ww advances only after both draws, so the sign and
                                                    ' body use the old ww while the overbar below uses
                                                    ' the new one.
                                                    ww = ww + stdom1.Length * 16 + 24

                                                    ' The root sign counts as one extra half-width unit
                                                    ' toward the wrap limit, so a body of "12" adds 3
                                                    ' units.
                                                    gyousu = gyousu + stdom1.Length + 1
                                                    ' For "12" starting at ww = 0, the new ww is 56, so
                                                    ' the overbar runs from x 24 to 56 relative to xx,
                                                    ' at y yy + 1.
                                                    g.DrawLine(pen1b, xx + ww - stdom1.Length * 16, yy + 1, xx + ww, yy + 1)

                                                Else
                                                    ' @body@ is laid out at the same 16 px per
                                                    ' character, but with no root sign or bar.
                                                    If Strings.Left(st, 1) = "@" Then  '根号の文で外す ++
                                                        ' @ follows the same cut-and-pad steps as &, so a
                                                        ' missing closing @ makes Left throw in the same
                                                        ' way.
                                                        st = st.Remove(0, 1) + "   "

                                                        type = st.IndexOf("@")
                                                        stdom1 = Strings.Left(st, type)
                                                        stdom2 = ""
                                                        For k = 1 To stdom1.Length + 2
                                                            stdom2 = stdom2 + " "
                                                        Next

                                                        st = st.Remove(0, type) + stdom2
                                                        g.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3, yy)
                                                        ' The body is drawn in fonttype1 as one string, so
                                                        ' lowercase letters inside @ stay upright instead of
                                                        ' switching to fonttype3. For example, "abc"
                                                        ' advances 48 px and adds 3 units.
                                                        ww = ww + stdom1.Length * 16
                                                        gyousu = gyousu + stdom1.Length
                                                    Else
                                                        ' ¢body¢ is laid out like @body@ and then adds a
                                                        ' small arc.
                                                        If Strings.Left(st, 1) = "¢" Then  '根号だけ   g =　＋次の√を外す++
                                                            st = st.Remove(0, 1) + "   "

                                                            type = st.IndexOf("¢")
                                                            stdom1 = Strings.Left(st, type)
                                                            stdom2 = ""
                                                            For k = 1 To stdom1.Length + 2
                                                                stdom2 = stdom2 + " "
                                                            Next

                                                            st = st.Remove(0, type) + stdom2
                                                            g.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3, yy)
                                                            ww = ww + stdom1.Length * 16
                                                            gyousu = gyousu + stdom1.Length
                                                            ' The arc box is 24 x 10 px, and the sweep from 185
                                                            ' to 355 degrees passes the top, so it bows upward.
                                                            ' For example, "ab" ending at ww = 100 gives a box
                                                            ' from x 76 to 100, centred at 88, over a body that
                                                            ' spans 68 to 100.
                                                            g.DrawArc(pen1b, xx + ww - stdom1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                        Else

                                                            ' Æ stacks + above - in one 17 px cell.
                                                            If Strings.Left(st, 1) = "Æ" Then  'いれかえる場合
                                                                g.DrawString("+", fonttype1, Brushes.Black, xx + ww + 3, yy - 2)
                                                                g.DrawString("-", fonttype1, Brushes.Black, xx + ww + 3, yy + 8)
                                                                ' The stacked pair takes 17 px and one unit, 3 px
                                                                ' more than a plain half-width character.
                                                                ww = ww + 17
                                                                gyousu = gyousu + 1
                                                            Else

                                                                If Strings.Left(st, 1) = "^" Then
                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + ww + 3, yy)
                                                                    ww = ww + 12
                                                                    gyousu = gyousu + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "Ò" Then  '2字 上つき
                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + ww + 3, yy - 12)
                                                                        ww = ww + 12
                                                                        gyousu = gyousu + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ó" Then  '3字    ３ 上つき
                                                                            g.DrawString("3", fonttype2, Brushes.Black, xx + ww + 3, yy - 12)
                                                                            ww = ww + 12
                                                                            gyousu = gyousu + 1


                                                                        Else
                                                                            ' #num/den# is a fraction. After these cuts, st1
                                                                            ' holds num, st2 holds den, and st starts at the
                                                                            ' closing #, which 609 removes. Both the / and the
                                                                            ' closing # must be present, otherwise IndexOf gives
                                                                            ' -1 and Left throws.
                                                                            If Strings.Left(st, 1) = "#" Then 'tebiki
                                                                                st = st.Remove(0, 1) + "  "
                                                                                ' Trace for st = "#1/12#+x". After the first cut, st
                                                                                ' is "1/12#+x  ", type = 1 and st1 = "1". Removing
                                                                                ' "1/" leaves "12#+x" and padding, type = 2 and st2
                                                                                ' = "12". The last cut leaves st starting with
                                                                                ' "#+x".
                                                                                type = st.IndexOf("/")
                                                                                st1 = Strings.Left(st, type)
                                                                                ' These long pads make up for the numerator and
                                                                                ' denominator removed here, since each later pass
                                                                                ' still removes one character.
                                                                                st = st.Remove(0, type + 1) + "                   　  "
                                                                                type = st.IndexOf("#")
                                                                                st2 = Strings.Left(st, type)
                                                                                st = st.Remove(0, type) + "                    　 "
                                                                                ' Every fraction case, including the plain 0 and the
                                                                                ' inline one, begins 2 px to the right of the
                                                                                ' current ww.
                                                                                ww = ww + 2
                                                                                ' A numerator of exactly "0" is drawn as a plain 0
                                                                                ' with no denominator. A denominator of exactly "1"
                                                                                ' prints the numerator inline. Only other fractions
                                                                                ' are stacked.
                                                                                If st1 = "0" Then
                                                                                    g.DrawString("0", fonttype1, Brushes.Black, xx + ww, yy)
                                                                                    ww = ww + 15
                                                                                    gyousu = gyousu + 1
                                                                                Else
                                                                                    If st2 = "1" Then
                                                                                        g.DrawString(st1, fonttype1, Brushes.Black, xx + ww, yy)
                                                                                        ' An inline numerator advances 15 px per character,
                                                                                        ' 1 px more than ordinary half-width text. gyousu
                                                                                        ' grows by its length.
                                                                                        ww = ww + st1.Length * 15
                                                                                        gyousu = gyousu + st1.ToString.Length
                                                                                    Else
                                                                                        '分母、分子が数式の場合の処理

                                                                                        If st1.ToString.Length < st2.ToString.Length Then
                                                                                            ' When the denominator is longer, the numerator
                                                                                            ' shifts right by half the length difference at 14
                                                                                            ' px per character. For example, "1" over "12" gives
                                                                                            ' i = 7.
                                                                                            i = (st2.ToString.Length - st1.ToString.Length) * 7
                                                                                            ' yy5 does not include the centring offset i; i is
                                                                                            ' added only when drawing. goukei, yy4 and yy3 copy
                                                                                            ' yy5 and so also leave i out.
                                                                                            yy5 = xx + ww + 5
                                                                                            yy2 = 0
                                                                                            yy4 = 0
                                                                                            yy3 = 0 'hiki長さ
                                                                                            yy8 = 0
                                                                                            yy6 = 0
                                                                                            ' In the numerator, √ takes 17 px, ^ takes 10 px,
                                                                                            ' and Æ and every other character take 14 px. yy2 =
                                                                                            ' 6 and yy8 = 2 mark that a root appeared. In the
                                                                                            ' longer-numerator branch, yy2 widens the bar and
                                                                                            ' yy8 shifts the denominator.
                                                                                            For yy1 = 0 To st1.Length - 1
                                                                                                If st1.Substring(yy1, 1) = "√" Then
                                                                                                    ' Numerator glyphs sit at yy - 12. Denominator
                                                                                                    ' glyphs are drawn at yy + 11 and the fraction bar
                                                                                                    ' at yy + 13, so the bar runs between the two rows.
                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, yy5 + i, yy - 12)

                                                                                                    ' The root itself advances yy5 by 17 px. yy4, 3 px
                                                                                                    ' further on, is the overbar start that the
                                                                                                    ' longer-numerator layout uses.
                                                                                                    yy4 = yy5 + 15 + 5
                                                                                                    yy5 = yy5 + 15 + 2
                                                                                                    yy2 = 6
                                                                                                    yy8 = 2

                                                                                                    goukei = yy5
                                                                                                    ' siz2 counts the characters from the first √ to the
                                                                                                    ' end of the numerator and sets the overbar length
                                                                                                    ' 15*siz2 - 7 at 424. For example, "2√3" gives siz2
                                                                                                    ' = 2 and a 23 px bar starting at goukei.
                                                                                                    siz2 = st1.Length - st1.IndexOf(st1.Substring(yy1, 1))
                                                                                                Else
                                                                                                    If st1.Substring(yy1, 1) = "Æ" Then  'wankaesuba +-を片付ける
                                                                                                        ' Inside a numerator the + is drawn at yy - 14 and
                                                                                                        ' the - at yy - 4, 2 px above the main-line Æ pair
                                                                                                        ' relative to the numerator row, and the pair takes
                                                                                                        ' 14 px.
                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, yy5 + i, yy - 14)
                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, yy5 + i, yy - 4)
                                                                                                        yy5 = yy5 + 14

                                                                                                    Else
                                                                                                        If st1.Substring(yy1, 1) = "^" Then
                                                                                                            ' A ^ in the numerator draws a small 2, 4 px right
                                                                                                            ' of yy5, and takes only 10 px, so "x^" is 24 px
                                                                                                            ' wide.
                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, yy5 + i + 4, yy - 12)
                                                                                                            yy5 = yy5 + 10
                                                                                                        Else
                                                                                                            If st1.Substring(yy1, 1) >= "a" And st1.Substring(yy1, 1) <= "z" Then
                                                                                                                ' Lowercase numerator letters go at yy - 15, 3 px
                                                                                                                ' higher than other numerator glyphs, in the italic
                                                                                                                ' fonttype3.
                                                                                                                g.DrawString(st1.Substring(yy1, 1), fonttype3, Brushes.Black, yy5 + i, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g.DrawString(st1.Substring(yy1, 1), fonttype1, Brushes.Black, yy5 + i, yy - 12)
                                                                                                            End If
                                                                                                            yy5 = yy5 + 14

                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                                ' yy3 keeps the position 5 px into the cell of the
                                                                                                ' last + or - seen after a √, so the root's overbar
                                                                                                ' can stop there instead of running to the end.
                                                                                                If yy2 = 6 Then  'ルートの場合の＋ー移動
                                                                                                    If st1.Substring(yy1, 1) = "+" Or st1.Substring(yy1, 1) = "-" Then
                                                                                                        yy3 = yy5 + 5 - 14   'ボックスの幅　大きい方の幅で描く jissen
                                                                                                    End If
                                                                                                End If

                                                                                            Next yy1
                                                                                            ' The overbar is drawn whenever the numerator holds a
                                                                                            ' √.
                                                                                            If st1.IndexOf("√") >= 0 Then
                                                                                                g.DrawLine(pen1b, goukei + i, yy - 11, goukei + i + 15 * siz2 - 7, yy - 11)
                                                                                            End If

                                                                                            ' Denominator characters are spaced 15 px by index,
                                                                                            ' so markers such as ^ still take a full cell. The
                                                                                            ' denominator sits 23 px below the numerator.
                                                                                            For yy1 = 0 To st2.Length - 1
                                                                                                If st2.Substring(yy1, 1) >= "a" And st2.Substring(yy1, 1) <= "z" Then
                                                                                                    ' Lowercase denominator letters are drawn at yy + 8,
                                                                                                    ' 3 px above the other denominator glyphs at yy +
                                                                                                    ' 11, each at 15 px times its index.
                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype3, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    If st2.Substring(yy1, 1) = "^" Then
                                                                                                        ' A ^ in the denominator draws a small 2 at yy + 13,
                                                                                                        ' so it sits 2 px lower than the plain denominator
                                                                                                        ' glyphs.
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12 + 2)
                                                                                                    Else
                                                                                                        ' In the denominator, ß and á draw a root sign with
                                                                                                        ' a fixed overbar of 10 px or 25 px. They also set
                                                                                                        ' naka, which lowers the following characters 4 px
                                                                                                        ' under it. naka is not reset when the fraction
                                                                                                        ' ends; only Ý clears it.
                                                                                                        If st2.Substring(yy1, 1) = "ß" Then
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 8)

                                                                                                            naka = True
                                                                                                            ' The ß overbar starts 25 px right of the root
                                                                                                            ' glyph's x and is 10 px long, at y yy + 16. For
                                                                                                            ' example, ß at index 0 gives a bar from ww + 30 to
                                                                                                            ' ww + 40 relative to xx.
                                                                                                            g.DrawLine(pen1b, xx + ww + 15 + 15 * (yy1 + 1), 25 + yy - 9, xx + ww + 15 + 15 * (yy1 + 1) + 10, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If st2.Substring(yy1, 1) = "á" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 8)

                                                                                                                naka = True

                                                                                                                ' á is drawn the same way as ß but with a 25 px bar.
                                                                                                                ' At index 0 it runs from ww + 30 to ww + 55
                                                                                                                ' relative to xx.
                                                                                                                g.DrawLine(pen1b, xx + ww + 15 + 15 * (yy1 + 1), 25 + yy - 9, xx + ww + 15 + 15 * (yy1 + 1) + 25, 25 + yy - 9)
                                                                                                            Else
                                                                                                                If naka = False Then
                                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12)
                                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12)
                                                                                                                Else

                                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 8)
                                                                                                                End If

                                                                                                            End If

                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Next yy1
                                                                                            ' The bar length follows the longer part at 13 px
                                                                                            ' per character plus 5. For example, "1" over "12"
                                                                                            ' gives i = 31, a bar from +5 to +44, and an advance
                                                                                            ' of 43 px. gyousu grows by the longer part's length
                                                                                            ' plus one.
                                                                                            i = st2.ToString.Length * 13 + 5  'hiki線rule longlength
                                                                                            g.DrawLine(pen1b, xx + ww + 5, 25 + yy - 12, xx + ww + i + 13, 25 + yy - 12)
                                                                                            ww = ww + i + 7 + 5
                                                                                            gyousu = gyousu + st2.ToString.Length + 1
                                                                                        Else
                                                                                            ' When the numerator is at least as long, i centres
                                                                                            ' the denominator instead, at 7 px per extra
                                                                                            ' numerator character. For example, "x+1" over "2"
                                                                                            ' gives i = 14.
                                                                                            i = (st1.ToString.Length - st2.ToString.Length) * 7
                                                                                            ' In this layout i is not added to numerator
                                                                                            ' positions, so the numerator starts at the
                                                                                            ' fraction's left edge plus 5.
                                                                                            yy5 = xx + ww + 5
                                                                                            yy2 = 0
                                                                                            yy4 = 0
                                                                                            yy3 = 0 'hiki長さ
                                                                                            yy8 = 0
                                                                                            yy6 = 0
                                                                                            For yy1 = 0 To st1.Length - 1
                                                                                                If st1.Substring(yy1, 1) = "√" Then
                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, yy5, yy - 12)
                                                                                                    ' yy4, 20 px past the root's x, is the left end of
                                                                                                    ' the overbar drawn after the numerator loop.
                                                                                                    yy4 = yy5 + 15 + 5
                                                                                                    yy5 = yy5 + 15 + 2
                                                                                                    yy2 = 6
                                                                                                    yy8 = 2
                                                                                                Else
                                                                                                    If st1.Substring(yy1, 1) = "Æ" Then  'wankaesuba +-を片付ける
                                                                                                        g.DrawString("+", fonttype1, Brushes.Black, yy5, yy - 14)
                                                                                                        g.DrawString("-", fonttype1, Brushes.Black, yy5, yy - 4)
                                                                                                        yy5 = yy5 + 14

                                                                                                    Else
                                                                                                        If st1.Substring(yy1, 1) = "^" Then
                                                                                                            g.DrawString("2", fonttype2, Brushes.Black, yy5 + 4, yy - 12)
                                                                                                            yy5 = yy5 + 10


                                                                                                        Else
                                                                                                            If st1.Substring(yy1, 1) >= "a" And st1.Substring(yy1, 1) <= "z" Then
                                                                                                                g.DrawString(st1.Substring(yy1, 1), fonttype3, Brushes.Black, yy5, yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                g.DrawString(st1.Substring(yy1, 1), fonttype1, Brushes.Black, yy5, yy - 12)
                                                                                                            End If
                                                                                                            yy5 = yy5 + 14

                                                                                                        End If
                                                                                                    End If

                                                                                                End If
                                                                                                If yy2 = 6 Then  'ルートの場合の＋ー移動
                                                                                                    If st1.Substring(yy1, 1) = "+" Or st1.Substring(yy1, 1) = "-" Then
                                                                                                        yy3 = yy5 + 5 - 14  'ボックスの幅　大きい方の幅で描く jissen
                                                                                                    End If
                                                                                                End If

                                                                                            Next yy1
                                                                                            If yy2 = 6 Then

                                                                                                ' yy6 is the end of the numerator plus 5. If a + or
                                                                                                ' - followed the root, the overbar stops at yy3;
                                                                                                ' otherwise it runs to yy6. For example, "√3+1"
                                                                                                ' drawn from x0 has a bar from yy4 = x0 + 20 to yy3
                                                                                                ' = x0 + 36, over the 3 only.
                                                                                                yy6 = yy5 + 5  'ルートの横線を伸ばす。
                                                                                                If yy6 > yy3 And yy3 > 0 Then
                                                                                                    g.DrawLine(pen1b, yy4, yy - 11, yy3, yy - 11)  'ルート外し
                                                                                                Else
                                                                                                    g.DrawLine(pen1b, yy4, yy - 11, yy6, yy - 11) 'ルート外し
                                                                                                End If

                                                                                            End If

                                                                                            ' The denominator is centred by i from 466 plus yy8,
                                                                                            ' the 2 px root shift.
                                                                                            For yy1 = 0 To st2.Length - 1
                                                                                                If st2.Substring(yy1, 1) >= "a" And st2.Substring(yy1, 1) <= "z" Then
                                                                                                    ' Each denominator glyph is shifted right by i plus
                                                                                                    ' yy8. With "x+1" over "2" and no root, the 2 is
                                                                                                    ' drawn at ww + 19 relative to xx.
                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype3, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    If st2.Substring(yy1, 1) = "^" Then
                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 12 + 2)
                                                                                                    Else
                                                                                                        If st2.Substring(yy1, 1) = "ß" Then
                                                                                                            ' ß and á here behave as in the shorter-numerator
                                                                                                            ' branch, with their glyphs and overbars shifted by
                                                                                                            ' i + yy8 and naka set for the characters that
                                                                                                            ' follow.
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 8)

                                                                                                            naka = True
                                                                                                            g.DrawLine(pen1b, xx + ww + 15 + i + yy8 + 15 * (yy1 + 1), 25 + yy - 9, xx + ww + 15 + i + yy8 + 15 * (yy1 + 1) + 10, 25 + yy - 9)
                                                                                                        Else
                                                                                                            If st2.Substring(yy1, 1) = "á" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 8)

                                                                                                                naka = True
                                                                                                                g.DrawLine(pen1b, xx + ww + 15 + i + yy8 + 15 * (yy1 + 1), 25 + yy - 9, xx + ww + 15 + i + yy8 + 15 * (yy1 + 1) + 25, 25 + yy - 9)
                                                                                                            Else
                                                                                                                If naka = False Then
                                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 12)
                                                                                                                Else
                                                                                                                    g.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 8)
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If

                                                                                                    End If
                                                                                                End If
                                                                                            Next yy1
                                                                                            ' When the numerator is as long or longer, the bar
                                                                                            ' is 14 px per numerator character plus 5, plus 6
                                                                                            ' more when a root appeared. For example, "x+1" over
                                                                                            ' "2" gives i = 47, a bar from +5 to +54, and a 54
                                                                                            ' px advance (the +5 and -5 cancel).
                                                                                            i = st1.ToString.Length * 14 + 5  'hiki線rule longlength
                                                                                            g.DrawLine(pen1b, xx + ww + 5, 25 + yy - 12, xx + ww + i + 7 + yy2, 25 + yy - 12)
                                                                                            ww = ww + i + 7 + 5 + yy2 - 5
                                                                                            gyousu = gyousu + st1.ToString.Length + 1
                                                                                        End If

                                                                                    End If
                                                                                End If
                                                                            Else

                                                                                ' Any other character is drawn in fonttype1. A
                                                                                ' Shift_JIS length of 1 means half-width: 14 px and
                                                                                ' one unit. Otherwise it is full-width: 28 px and
                                                                                ' two units. The exception is °, which is two bytes
                                                                                ' in Shift_JIS but drawn narrow, so it gets 12 px.
                                                                                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ww, yy)
                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                    ww = ww + 14
                                                                                    gyousu = gyousu + 1
                                                                                Else

                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                        ww = ww + 28 - 16
                                                                                    Else

                                                                                        ww = ww + 28

                                                                                    End If
                                                                                    gyousu = gyousu + 2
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
            ' The wrap check runs after each character. For example, su = 20 breaks at 40
            ' half-width units (20 full-width characters) or beyond 540 px.
            If gyousu >= su * 2 Or ww > 27 * su Then


                ' Mid(st, 2, 1) is the next character, since the current one is still at position
                ' 1. A following full- or half-width period or comma is drawn at the end of this
                ' line instead of starting the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'gyou2 ; gyou3
                    ' The punctuation is drawn at the current ww, right after the character just
                    ' placed, so that line carries one more glyph than the limit would allow.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ww, yy)

                    ' Appending a space before the removal keeps the length needed for the fixed
                    ' loop count. This Remove drops the current character, and 609 then drops the
                    ' punctuation.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = ww
                gyousu = 0
                ' Only yy moves down, by siz = 40 px. xx is unchanged, so every wrapped line
                ' starts at the same left edge as the first.
                yy = yy + siz
                ' ww and gyousu are both reset, so the two wrap limits are measured afresh for
                ' each line.
                ww = 0
            End If
            ' This removal brings the next character to position 1 for the following pass. After a
            ' marker group it drops the closing marker that the cut left in place.
            st = st.Remove(0, 1)
        Next j
        ' Only the 50 x 100 scratch is disposed. The field g and the sheet bitmap it draws on stay
        ' alive for display and printing.
        gimg.Dispose() : img.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same markup rules as gyou2, but draws onto img3 through g3 and handles denominators
    ''' more simply: no ß, á, Þ, Ý, naka or ^ in the denominator. Here the local g is only the 50 x
    ''' 100 bracket scratch.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        ' The locals mirror gyou2's, except that naka, goukei, siz2 and a separately named scratch
        ' Graphics are absent. This version neither tracks Þ and Ý nor draws a numerator root's
        ' overbar in the shorter-numerator case.
        Dim ww As Integer
        Dim siz As Integer
        Dim gyousu As Integer
        Dim yy5 As Integer
        Dim img As New Bitmap(50, 100)
        ' Because this g hides the field g, nothing in this method draws on the sheet bitmap img.
        ' All visible output goes to g3 and so to img3.
        Dim g As Graphics = Graphics.FromImage(img)

        Dim i As Integer
        Dim k As Integer
        Dim type As Integer
        Dim stdom1 As String
        Dim stdom2 As String
        Dim st1 As String
        Dim st2 As String

        siz = 40 'gyou3
        ' img3 is 300 px wide, while the wrap limit is 27 * su px. For example, su = 11 gives 297
        ' px, so a line from xx = 0 wraps just inside the bitmap's width.
        yy = 12 + yy 'gyou3
        ww = 0
        gyousu = 0
        Dim j As Integer
        Dim yy1 As Integer
        Dim yy2 As Integer
        Dim yy3 As Integer
        Dim yy4 As Integer
        Dim yy6 As Integer
        Dim yy8 As Integer
        ' Same fixed pass count and single removal per pass as in gyou2, so the padding rules for
        ' &, @, ¢ and # carry over unchanged.
        For j = 1 To st.Length
            ' There is no branch for Þ or Ý before this test, unlike in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ww, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ww = ww + 15 + 7
                Else
                    ww = ww + 15
                End If
                gyousu = gyousu + 1
            Else
                ' ~, ¡, ^, Ò and Ó draw with the same offsets and 12 px advances as in gyou2, only
                ' onto g3.
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + ww + 3, yy)
                    ww = ww + 12
                    gyousu = gyousu + 1
                Else
                    If Strings.Left(st, 1) = "¡" Then
                        g3.DrawString("4", fonttype2, Brushes.Black, xx + ww + 3, yy)
                        ww = ww + 12
                        gyousu = gyousu + 1
                    Else
                        If Strings.Left(st, 1) = "Í" Then
                            ' Here the local g fills and draws the scratch, and the stretched 50 x
                            ' 200 copy, still opaque white, goes onto g3.
                            g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            g3.DrawImage(img, xx + ww + 5, yy - 12, 50, 200)
                            ww = ww + 11
                            gyousu = gyousu + 1
                        Else
                            If Strings.Left(st, 1) = "Ì" Then
                                g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                g.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                g3.DrawImage(img, xx + ww + 3, yy - 12, 50, 200)
                                ww = ww + 14 - 5 + 3
                                gyousu = gyousu + 1
                            Else

                                If Strings.Left(st, 1) = "Ú" Then
                                    g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    g.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                    g3.DrawImage(img, xx + ww + 5, yy - 12, 50, 200)
                                    ww = ww + 11
                                    gyousu = gyousu + 1
                                Else
                                    If Strings.Left(st, 1) = "Ù" Then
                                        g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                        g3.DrawImage(img, xx + ww + 3, yy - 12, 50, 200)
                                        ww = ww + 14 - 5 + 3
                                        gyousu = gyousu + 1
                                    Else
                                        If Strings.Left(st, 1) = "&" Then  'wurudasi
                                            ' The &, @ and ¢ groups use the same cut, pad, draw
                                            ' and advance steps as in gyou2. A missing closing
                                            ' marker makes Left throw here too.
                                            st = st.Remove(0, 1) + "   "
                                            type = st.IndexOf("&")
                                            stdom1 = Strings.Left(st, type)
                                            stdom2 = ""
                                            For k = 1 To stdom1.Length + 2
                                                stdom2 = stdom2 + " "
                                            Next
                                            st = st.Remove(0, type) + stdom2
                                            g3.DrawString("√", fonttype1, Brushes.Black, xx + ww + 3, yy)
                                            g3.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3 + 19, yy)
                                            ww = ww + stdom1.Length * 16 + 24

                                            gyousu = gyousu + stdom1.Length + 1
                                            g3.DrawLine(pen1b, xx + ww - stdom1.Length * 16, yy + 1, xx + ww, yy + 1)

                                        Else
                                            If Strings.Left(st, 1) = "@" Then  '根号の文で外す ++
                                                st = st.Remove(0, 1) + "   "

                                                type = st.IndexOf("@")
                                                stdom1 = Strings.Left(st, type)
                                                stdom2 = ""
                                                For k = 1 To stdom1.Length + 2
                                                    stdom2 = stdom2 + " "
                                                Next

                                                st = st.Remove(0, type) + stdom2
                                                g3.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3, yy)
                                                ww = ww + stdom1.Length * 16
                                                gyousu = gyousu + stdom1.Length
                                            Else
                                                If Strings.Left(st, 1) = "¢" Then  '根号だけ   g =　＋次の√を外す++
                                                    st = st.Remove(0, 1) + "   "

                                                    type = st.IndexOf("¢")
                                                    stdom1 = Strings.Left(st, type)
                                                    stdom2 = ""
                                                    For k = 1 To stdom1.Length + 2
                                                        stdom2 = stdom2 + " "
                                                    Next

                                                    st = st.Remove(0, type) + stdom2
                                                    g3.DrawString(stdom1, fonttype1, Brushes.Black, xx + ww + 3, yy)
                                                    ww = ww + stdom1.Length * 16
                                                    gyousu = gyousu + stdom1.Length
                                                    ' Same arc geometry as in gyou2: a 24 x 10 px box,
                                                    ' about half the body width left of the new ww,
                                                    ' bowing upward.
                                                    g3.DrawArc(pen1b, xx + ww - stdom1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                Else

                                                    If Strings.Left(st, 1) = "Æ" Then  'いれかえる場合
                                                        g3.DrawString("+", fonttype1, Brushes.Black, xx + ww + 3, yy - 2)
                                                        g3.DrawString("-", fonttype1, Brushes.Black, xx + ww + 3, yy + 8)
                                                        ww = ww + 17
                                                        gyousu = gyousu + 1
                                                    Else

                                                        If Strings.Left(st, 1) = "^" Then
                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + ww + 3, yy)
                                                            ww = ww + 12
                                                            gyousu = gyousu + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ò" Then  '2字 上つき
                                                                g3.DrawString("2", fonttype2, Brushes.Black, xx + ww + 3, yy - 12)
                                                                ww = ww + 12
                                                                gyousu = gyousu + 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ó" Then  '3字    ３ 上つき
                                                                    g3.DrawString("3", fonttype2, Brushes.Black, xx + ww + 3, yy - 12)
                                                                    ww = ww + 12
                                                                    gyousu = gyousu + 1


                                                                Else
                                                                    ' Fractions are cut the same way as in gyou2, with
                                                                    ' both the / and the closing # required. After the
                                                                    ' cuts, st starts at the closing #.
                                                                    If Strings.Left(st, 1) = "#" Then 'tebiki
                                                                        st = st.Remove(0, 1) + "  "
                                                                        type = st.IndexOf("/")
                                                                        st1 = Strings.Left(st, type)
                                                                        st = st.Remove(0, type + 1) + "                   　  "
                                                                        type = st.IndexOf("#")
                                                                        st2 = Strings.Left(st, type)
                                                                        st = st.Remove(0, type) + "                    　 "
                                                                        ' As in gyou2, every fraction case starts 2 px right
                                                                        ' of the current ww. A numerator of "0" or a
                                                                        ' denominator of "1" takes the inline paths below.
                                                                        ww = ww + 2
                                                                        If st1 = "0" Then
                                                                            g3.DrawString("0", fonttype1, Brushes.Black, xx + ww, yy)
                                                                            ww = ww + 15
                                                                            gyousu = gyousu + 1
                                                                        Else
                                                                            If st2 = "1" Then
                                                                                g3.DrawString(st1, fonttype1, Brushes.Black, xx + ww, yy)
                                                                                ww = ww + st1.Length * 15
                                                                                gyousu = gyousu + st1.ToString.Length
                                                                            Else
                                                                                '分母、分子が数式の場合の処理

                                                                                If st1.ToString.Length < st2.ToString.Length Then
                                                                                    ' When the denominator is longer, the numerator is
                                                                                    ' shifted right by i, at 7 px per extra denominator
                                                                                    ' character. For example, "1" over "12" gives i = 7.
                                                                                    i = (st2.ToString.Length - st1.ToString.Length) * 7
                                                                                    yy5 = xx + ww + 5
                                                                                    yy2 = 0
                                                                                    yy4 = 0
                                                                                    yy3 = 0 'hiki長さ
                                                                                    yy8 = 0
                                                                                    yy6 = 0
                                                                                    For yy1 = 0 To st1.Length - 1
                                                                                        If st1.Substring(yy1, 1) = "√" Then
                                                                                            ' Numerator glyph rules match gyou2: √ takes 17 px,
                                                                                            ' ^ takes 10 px, and Æ and other characters take 14
                                                                                            ' px, at yy - 12 or yy - 15 for letters.
                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, yy5 + i, yy - 12)

                                                                                            yy4 = yy5 + 15 + 5
                                                                                            yy5 = yy5 + 15 + 2
                                                                                            yy2 = 6
                                                                                            yy8 = 2

                                                                                        Else
                                                                                            If st1.Substring(yy1, 1) = "Æ" Then  'wankaesuba +-を片付ける
                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, yy5 + i, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, yy5 + i, yy - 4)
                                                                                                yy5 = yy5 + 14

                                                                                            Else
                                                                                                If st1.Substring(yy1, 1) = "^" Then
                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, yy5 + i + 4, yy - 12)
                                                                                                    yy5 = yy5 + 10
                                                                                                Else
                                                                                                    If st1.Substring(yy1, 1) >= "a" And st1.Substring(yy1, 1) <= "z" Then
                                                                                                        g3.DrawString(st1.Substring(yy1, 1), fonttype3, Brushes.Black, yy5 + i, yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(st1.Substring(yy1, 1), fonttype1, Brushes.Black, yy5 + i, yy - 12)
                                                                                                    End If
                                                                                                    yy5 = yy5 + 14

                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                        If yy2 = 6 Then  'ルートの場合の＋ー移動
                                                                                            If st1.Substring(yy1, 1) = "+" Or st1.Substring(yy1, 1) = "-" Then
                                                                                                yy3 = yy5 + 5 - 14   'ボックスの幅　大きい方の幅で描く jissen
                                                                                            End If
                                                                                        End If

                                                                                    Next yy1


                                                                                    ' In this branch each denominator glyph sits at ww +
                                                                                    ' 5 + 15 * index with no centring shift. Letters are
                                                                                    ' at yy + 8 and all other characters at yy + 11.
                                                                                    For yy1 = 0 To st2.Length - 1
                                                                                        If st2.Substring(yy1, 1) >= "a" And st2.Substring(yy1, 1) <= "z" Then
                                                                                            g3.DrawString(st2.Substring(yy1, 1), fonttype3, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12 - 5 + 2)
                                                                                        Else

                                                                                            ' Every non-letter, including ^, ß and á, is drawn
                                                                                            ' as its own glyph in fonttype1.
                                                                                            g3.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + 15 * yy1, 23 + yy - 12)

                                                                                        End If

                                                                                    Next yy1
                                                                                    ' For example, "1" over "12" gives i = 31, a bar
                                                                                    ' from ww + 5 to ww + 44 and a 43 px advance, as in
                                                                                    ' gyou2.
                                                                                    i = st2.ToString.Length * 13 + 5  'hiki線rule longlength
                                                                                    g3.DrawLine(pen1b, xx + ww + 5, 25 + yy - 12, xx + ww + i + 13, 25 + yy - 12)
                                                                                    ww = ww + i + 7 + 5
                                                                                    gyousu = gyousu + st2.ToString.Length + 1
                                                                                Else
                                                                                    ' When the numerator is at least as long, i becomes
                                                                                    ' the denominator's centring offset, for example 14
                                                                                    ' for "x+1" over "2".
                                                                                    i = (st1.ToString.Length - st2.ToString.Length) * 7
                                                                                    yy5 = xx + ww + 5
                                                                                    yy2 = 0
                                                                                    yy4 = 0
                                                                                    yy3 = 0 'hiki長さ
                                                                                    yy8 = 0
                                                                                    yy6 = 0
                                                                                    For yy1 = 0 To st1.Length - 1
                                                                                        If st1.Substring(yy1, 1) = "√" Then
                                                                                            g3.DrawString("√", fonttype1, Brushes.Black, yy5, yy - 12)
                                                                                            yy4 = yy5 + 15 + 5
                                                                                            yy5 = yy5 + 15 + 2
                                                                                            yy2 = 6
                                                                                            yy8 = 2
                                                                                        Else
                                                                                            If st1.Substring(yy1, 1) = "Æ" Then  'wankaesuba +-を片付ける
                                                                                                g3.DrawString("+", fonttype1, Brushes.Black, yy5, yy - 14)
                                                                                                g3.DrawString("-", fonttype1, Brushes.Black, yy5, yy - 4)
                                                                                                yy5 = yy5 + 14

                                                                                            Else
                                                                                                If st1.Substring(yy1, 1) = "^" Then
                                                                                                    g3.DrawString("2", fonttype2, Brushes.Black, yy5 + 4, yy - 12)
                                                                                                    yy5 = yy5 + 10


                                                                                                Else
                                                                                                    If st1.Substring(yy1, 1) >= "a" And st1.Substring(yy1, 1) <= "z" Then
                                                                                                        g3.DrawString(st1.Substring(yy1, 1), fonttype3, Brushes.Black, yy5, yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(st1.Substring(yy1, 1), fonttype1, Brushes.Black, yy5, yy - 12)
                                                                                                    End If
                                                                                                    yy5 = yy5 + 14

                                                                                                End If
                                                                                            End If

                                                                                        End If
                                                                                        If yy2 = 6 Then  'ルートの場合の＋ー移動
                                                                                            If st1.Substring(yy1, 1) = "+" Or st1.Substring(yy1, 1) = "-" Then
                                                                                                yy3 = yy5 + 5 - 14  'ボックスの幅　大きい方の幅で描く jissen
                                                                                            End If
                                                                                        End If

                                                                                    Next yy1
                                                                                    ' The root overbar runs from yy4 to yy3 when a + or
                                                                                    ' - followed the root, and to yy6 otherwise, the
                                                                                    ' same rule as in gyou2.
                                                                                    If yy2 = 6 Then

                                                                                        yy6 = yy5 + 5  'ルートの横線を伸ばす。
                                                                                        If yy6 > yy3 And yy3 > 0 Then
                                                                                            g3.DrawLine(pen1b, yy4, yy - 11, yy3, yy - 11)  'ルート外し
                                                                                        Else
                                                                                            g3.DrawLine(pen1b, yy4, yy - 11, yy6, yy - 11) 'ルート外し
                                                                                        End If

                                                                                    End If

                                                                                    ' The denominator is shifted by i plus the 2 px yy8
                                                                                    ' root shift, with letters at yy + 8 and everything
                                                                                    ' else at yy + 11.
                                                                                    For yy1 = 0 To st2.Length - 1
                                                                                        If st2.Substring(yy1, 1) >= "a" And st2.Substring(yy1, 1) <= "z" Then
                                                                                            g3.DrawString(st2.Substring(yy1, 1), fonttype3, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 12 - 5 + 2)
                                                                                        Else

                                                                                            g3.DrawString(st2.Substring(yy1, 1), fonttype1, Brushes.Black, xx + ww + 5 + i + yy8 + 15 * yy1, 23 + yy - 12)

                                                                                        End If

                                                                                    Next yy1
                                                                                    i = st1.ToString.Length * 14 + 5  'hiki線rule longlength
                                                                                    ' The bar is 14 px per numerator character plus 5,
                                                                                    ' plus 6 when a root appeared. For example, "√3"
                                                                                    ' over "2" gives i = 33 and a bar from ww + 5 to ww
                                                                                    ' + 46.
                                                                                    g3.DrawLine(pen1b, xx + ww + 5, 25 + yy - 12, xx + ww + i + 7 + yy2, 25 + yy - 12)
                                                                                    ww = ww + i + 7 + 5 + yy2 - 5
                                                                                    gyousu = gyousu + st1.ToString.Length + 1
                                                                                End If

                                                                            End If
                                                                        End If
                                                                    Else

                                                                        ' Plain characters follow gyou2's width rule: 14 px
                                                                        ' and one unit when the Shift_JIS length equals the
                                                                        ' character count, otherwise 28 px (12 px for °) and
                                                                        ' two units.
                                                                        g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ww, yy)
                                                                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                            ww = ww + 14
                                                                            gyousu = gyousu + 1
                                                                        Else

                                                                            If Strings.Left(st, 1) = "°" Then
                                                                                ww = ww + 28 - 16
                                                                            Else

                                                                                ww = ww + 28

                                                                            End If
                                                                            gyousu = gyousu + 2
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
            ' Same two wrap limits as in gyou2: su * 2 half-width units or more than 27 * su px on
            ' the current line.
            If gyousu >= su * 2 Or ww > 27 * su Then


                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'gyou2 ; gyou3
                    ' A trailing period or comma is pulled onto the finished line and then
                    ' consumed by the extra Remove plus the end-of-pass removal, keeping the pass
                    ' count in step.
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ww, yy)

                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = ww
                gyousu = 0
                ' Lines step down by siz = 40 px on img3; with the initial 12 px offset, img3's
                ' 600 px height holds about fourteen lines.
                yy = yy + siz
                ww = 0
            End If
            ' The one removal per pass that the fixed loop count depends on.
            st = st.Remove(0, 1)
        Next j
        ' Only the scratch is disposed; g3 and img3 are fields and stay usable for later calls.
        g.Dispose() : img.Dispose()
    End Sub

    'クリップボードにコピーする
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) _
              Handles PictureBox1.MouseClick

        'ダイアログを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
            "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'PictureBox1のイメージをクリックボードにコピーする
            With PictureBox1
                ' The True argument keeps the image on the clipboard after the application exits.
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            ' This confirmation appears after Yes even when Image is Nothing and nothing was
            ' placed on the clipboard.
            MessageBox.Show("クリックボードにコピーしました。")
        End If


    End Sub

    ''' <summary>
    ''' Reads its settings from the default instance of Form5, so Form5's combo boxes, RadioButton1
    ''' and arrays must be filled before this form loads.
    ''' </summary>
    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The seven-element array literal replaces the eight-slot array declared here; the loops
        ' run 0 to 6.
        Dim su(7) As String
        ' flag starts False and is only ever set to True, so any single match among the fifteen
        ' combos decides the section 2 heading.
        Dim flag As Boolean = False

        su = {"I1", "I2", "I3", "I4", "I5", "I6", "I7"}


        ' flag becomes True when any of ComboBox16 to ComboBox30 holds one of I1 to I7. It only
        ' selects the heading wording for section 2.
        For i = 0 To 6
            ' The match is on the whole Text value, so a combo reading "I1 " with a trailing
            ' space, or any other code, leaves flag as it was.
            If Form5.ComboBox16.Text = su(i) Then
                flag = True
            End If
        Next
        '1ullaipt
        For i = 0 To 6
            If Form5.ComboBox17.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox18.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox19.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox20.Text = su(i) Then
                flag = True
            End If
        Next
        '2201
        For i = 0 To 6
            If Form5.ComboBox21.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox22.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox23.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox24.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox25.Text = su(i) Then
                flag = True
            End If
        Next

        '3kurokrok
        For i = 0 To 6
            If Form5.ComboBox26.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox27.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox28.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox29.Text = su(i) Then
                flag = True
            End If
        Next
        For i = 0 To 6
            If Form5.ComboBox30.Text = su(i) Then
                flag = True
            End If
        Next

        ' RadioButton1 selects the bold font set for all three fonttype fields. gyou2 reads these
        ' fields, so this must come before any gyou2 call.
        If Form5.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
        End If
        ' Only indices 1 to 100 are copied; slot 0 never is. Form5's arrays must have at least 101
        ' elements.
        For i = 1 To 100

            ' The copy happens once, at load, into this form's own arrays, so later edits to
            ' Form5's arrays do not reach a sheet that is already drawn.
            monkota(i) = Form5.monkota(i)
            monkotas(i) = Form5.monkotas(i)
            mondai(i) = Form5.mondai(i)
            ' za decides the layout of left-column problems further down, so it must be copied
            ' before the problem loop runs.
            za(i) = Form5.za(i)
        Next i

        ' A new Bitmap starts fully transparent, so this white fill gives the printed and copied
        ' sheet a white background. It must come before any drawing.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' toi holds the heading instruction text and moto the section number that comes before it.
        Dim toi As String

        Dim moto As String
        ' The heading starts with a full-width space, which gyou2 counts as 28 px and two units,
        ' leaving a visible gap after the number.
        toi = "　次の式を計算しなさい。"
        ' With moto, the first heading is 14 characters: "１" (28 px, 2 units), "." (14 px, 1
        ' unit), the full-width space, ten full-width characters and "。". That is 27 units and 378
        ' px, under the su = 20 limits of 40 and 540, so it fits on one line.
        moto = "１."
        ' su = 20 wraps the first heading at 40 half-width units or 540 px.
        gyou2(0, 0, moto + toi, 20)
        ' "２." is one full-width character (28 px) and one half-width character (14 px), so the
        ' heading text at 692 starts right after it: 650 + 42.
        gyou2(650, 0, "２.", 21)
        If flag = True Then
            ' This wording is 24 full-width characters, or 48 units. With su = 21, gyou2 wraps
            ' once gyousu reaches 42, right after the 21st character "な". The final "さい。" is drawn
            ' 40 px lower, still starting at x 692.
            toi = "　次の式で，方程式の解や比例式の値を求めなさい。"

        Else
            ' This wording is 17 full-width characters: 34 units and 476 px, under the 42 unit and
            ' 567 px limits for su = 21, so it stays on one line.
            toi = "　次の式の方程式の解を求めなさい。"

        End If
        ' su = 21 allows 567 px per line, so a full line starting at x 692 ends near x 1259,
        ' inside the 1300 px sheet.
        gyou2(692, 0, toi, 21)
        '問題数が多くなった場合の処理
        For k = 1 To 30
            ' Problems 1 to 15 fill the left column and 16 to 30 the right one, both numbered 1 to
            ' 15. Rows are 121 px apart, with row k starting at 121k - 40, so the first row is at
            ' 81.
            If k <= 15 Then
                ' When both za(k) and za(k + 30) are empty, the problem is one line. Otherwise it
                ' gets two halves, 250 px apart. Each half has two lines of mondai text, a 160 px
                ' rule, and a za value.
                If za(k) = "" And za(k + 30) = "" Then
                    ' "(10) " is one half-width character longer than "(9) ", so two-digit labels
                    ' start 14 px further left (36 instead of 50) to keep the closing parenthesis
                    ' aligned.
                    If k > 9 Then
                        ' Row k starts at y = 121k - 40, which is 81 for k = 1 and 1775 for k =
                        ' 15. gyou2 adds 12, so the first text line of row 15 sits at 1787.
                        gyou2(36, 121 * k - 40, "(" + k.ToString + ") " + mondai(k), 35)

                    Else
                        ' "(9) " is four half-width characters, 56 px, so text starting at x 50
                        ' begins at 106. "(10) " from x 36 (70 px) also ends at 106.
                        gyou2(50, 121 * k - 40, "(" + k.ToString + ") " + mondai(k), 35)
                    End If
                Else
                    If k > 9 Then
                        ' The label alone is drawn with su = 25; at four or five half-width
                        ' characters it never reaches the wrap limits.
                        gyou2(36, 121 * k - 40, "(" + k.ToString + ") ", 25)
                    Else
                        gyou2(50, 121 * k - 40, "(" + k.ToString + ") ", 25)

                    End If
                    ' Both halves draw the same mondai(k + 30) and mondai(k + 60) text at x 156
                    ' and 406; only the za value under each rule differs.
                    gyou2(156, 121 * k - 40, mondai(k + 30), 25)
                    gyou2(156, 121 * k - 40 + 25, mondai(k + 60), 25)
                    ' The rule is 65 px below the row's top, at y = 121k + 25, and runs 160 px
                    ' from x 120 to 280.
                    g.DrawLine(pen1b, 120, 121 * k + 25, 280, 121 * k + 25)
                    ' za(k) starts at x 120, the left end of the rule, on the same y as the second
                    ' text line, 25 px below the first.
                    gyou2(120, 121 * k - 40 + 25, za(k), 25)


                    gyou2(406, 121 * k - 40, mondai(k + 30), 25)
                    gyou2(406, 121 * k - 40 + 25, mondai(k + 60), 25)
                    ' The right half repeats the left half's rule 250 px further right, from x 370
                    ' to 530 at the same y.
                    g.DrawLine(pen1b, 120 + 250, 121 * k + 25, 280 + 250, 121 * k + 25)
                    gyou2(120 + 250, 121 * k - 40 + 25, za(k + 30), 25)

                End If
            Else
                ' Uses the same 14 px label shift as the left column: 686 instead of 700.
                If k - 15 > 9 Then
                    ' Right-column problems do not check za, so they are always one line.
                    gyou2(0 + 686, 121 * (k - 15) - 40, "(" + (k - 15).ToString + ") " + mondai(k), 35)
                Else
                    ' k - 15 restarts the labels at 1 and reuses the left column's y positions.
                    ' Single-digit labels start at x 700, 50 px right of the divider.
                    gyou2(0 + 700, 121 * (k - 15) - 40, "(" + (k - 15).ToString + ") " + mondai(k), 35)

                End If

            End If
        Next
        ' Divider between the two columns, at the same x as the "２." heading.
        g.DrawLine(pen1b, 650, 50, 650, 1910)
        ' The form shows, prints and copies this same bitmap object.
        PictureBox1.Image = img

    End Sub
End Class
