''' <summary>
''' Generates sets of thirty random problems that simplify sums and differences of bracketed linear
''' expressions with integer or fractional coefficients, keeps their answers, and draws them as
''' images. A button calls a mon routine, which sets monnum, clears the sheets and calls one
''' Sikimoji generator per problem. Each generator leaves its problem and answer in shared fields,
''' and mon copies them into the mondai, monkotas, monkota and za arrays, rejecting repeats. gyou2
''' and gyou23 turn the marker-laden strings into drawn text on img and img3. Button7 then draws the
''' answers of whichever set monnum names.
''' </summary>
Public Class Form41

    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    ''' <summary>
    ''' Problem sheet. gyou2 and gkakko draw on it through g. Every mon routine blanks only its left
    ''' 600 by 600 area before drawing, then shows it in PictureBox1, from which it can be copied to
    ''' the clipboard.
    ''' </summary>
    Dim img As New Bitmap(1300, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Answer sheet, 300 by 600. gyou23 and kakko draw on it through g3. The mon routines blank it
    ''' and show it empty, and Button7 fills it with the answers of the current set before showing
    ''' it in PictureBox3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the main 20-point face for ordinary characters, radicals, bracket glyphs and fraction
    ''' parts. gyou2 advances 14 pixels for its half-width characters and 28 for full-width ones.
    ''' </summary>
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is used only by kakko and gkakko, to draw the brace that they then stretch vertically.
    ''' </summary>
    Dim fntc As Font = New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc, an italic face, draws the letters a to z so that variables look different from
    ''' digits.
    ''' </summary>
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is the small face for the exponent digits drawn for the ^, ~, ¡, Ò and Ó markers.
    ''' </summary>
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws fraction bars, root overlines, the rules under vertical problems and the arc of
    ''' the ¢ marker.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)

    ''' <summary>
    ''' All generator routines draw from this one instance, so successive calls continue a single
    ''' random sequence.
    ''' </summary>
    Dim rnd As New System.Random

    ''' <summary>
    ''' monkota holds the column-aligned answers of the vertical problems: index n holds the sum and
    ''' n + 30 holds the difference.
    ''' </summary>
    Public monkota(100) As String
    ''' <summary>
    ''' monkotas holds the plain answer strings at 1 to 30 for every set. The vertical set also
    ''' stores its differences at 31 to 60.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai holds the problem strings at 1 to 30. The vertical set also stores its first operand
    ''' line at 31 to 60 and its second at 61 to 90.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Number of the problem type last generated, 1 to 7. It stays 0 until a set is made: Button8
    ''' treats 0 as an error, and Button7 handles it as a separate case.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' dai and kota are the outputs of Sikimoji41 to 46: the problem markup and the simplified
    ''' answer, overwritten on each call.
    ''' </summary>
    Public dai As String
    Public kota As String
    ''' <summary>
    ''' dai1, dai2, zan1, zan2, kota1, kota2, kota11 and kota22 are the outputs of Sikimoji47. They
    ''' hold the two padded operand lines, the two sign labels, the plain sum and difference, and
    ''' the padded forms of the sum and difference.
    ''' </summary>
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    ''' <summary>
    ''' za keeps the sign label of each vertical problem: index n for the sum and n + 30 for the
    ''' difference.
    ''' </summary>
    Public za(100) As String
    Public kota1 As String
    Public kota2 As String
    Public kota11 As String
    Public kota22 As String
    ''' <summary>
    ''' Counts the bytes of a string in Shift_JIS, which gives one byte per half-width character and
    ''' two per full-width character. gyou2 and gyou23 compare this count with the string length to
    ''' choose the advance width of a single character.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' for "abcd" and 2 it returns "cd".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
          ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' for "abcd" and 2 it returns "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String,
          ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If

    End Function

    ''' <summary>
    ''' Draws a brace stretched to height bai on the answer sheet. The glyph is rendered once into a
    ''' white 30 by 60 scratch bitmap, then scaled into a 30-pixel-wide box whose top-left corner
    ''' sits 10 pixels left of and 13 pixels above (xx, yy). The white fill covers whatever lay
    ''' under that box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim imgg5 As New Bitmap(30, 60)
        Dim gg5 As Graphics = Graphics.FromImage(imgg5)
        gg5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(imgg5, xx - 10, yy - 13, 30, bai)
        gg5.Dispose() : imgg5.Dispose()
    End Sub

    ''' <summary>
    ''' Same steps as kakko, but draws onto the problem sheet through g instead of g3.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim imgg5 As New Bitmap(30, 60)
        Dim gg5 As Graphics = Graphics.FromImage(imgg5)
        gg5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(imgg5, xx - 10, yy - 13, 30, bai)
        gg5.Dispose() : imgg5.Dispose()
    End Sub


    ''' <summary>
    ''' Draws markup text st on the problem sheet from (xx, yy), wrapping each line after about su
    ''' full-width characters. The loop runs st.Length times, a count fixed at entry, and every pass
    ''' consumes the front character with Remove(0, 1). Tokens that span several characters remove
    ''' their content and pad st with spaces, so the string never empties before the count runs out.
    ''' bx is the pixel offset within the line and cx the line width in half-width units.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim bx, cx, dx, ex As Integer
        Dim minas As Boolean = False
        ' Line spacing in pixels, added to yy on each wrap.
        dx = 40
        ' Scratch bitmap for tall brackets. Each glyph is drawn here at normal size and then
        ' stretched to double height, so that one bracket spans both the numerator and the
        ' denominator of a fraction.
        Dim imgg12 As New Bitmap(50, 100)
        Dim gg12 As Graphics = Graphics.FromImage(imgg12)
        ' Shifts the baseline 12 pixels down. Fraction numerators are then drawn back up at yy -
        ' 12, and denominators below at yy + 11.
        yy = 12 + yy
        bx = 0
        cx = 0
        Dim stt As String
        Dim i As Integer
        Dim ja As Integer
        Dim s, ss As Integer
        For i = 1 To st.Length
            ' Þ and Ý only switch minas on and off and draw nothing. minas moves plain denominator
            ' characters 4 pixels lower. The GoTo skips the remaining tests but still reaches the
            ' wrap check and the Remove at nnn.
            If Strings.Left(st, 1) = "Þ" Then
                minas = True
                GoTo nnn
            End If
            If Strings.Left(st, 1) = "Ý" Then
                minas = False
                GoTo nnn
            End If
            ' Letters from a to z use the italic face, drawn 4 pixels higher than ordinary text. m
            ' and w advance 22 pixels and the other letters 15, and each letter counts as one
            ' half-width unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + bx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    bx = bx + 22
                Else
                    bx = bx + 15
                End If
                cx = cx + 1
                GoTo nnn
            End If
            ' ~ and ¡ draw a small 3 or 4 as an exponent after the previous character, advancing
            ' 12 pixels.
            If Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + bx + 3, yy)
                bx = bx + 12
                cx = cx + 1
                GoTo nnn
            End If
            If Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + bx + 3, yy)
                bx = bx + 12
                cx = cx + 1
                GoTo nnn
            End If
            ' Í and Ì draw a tall ( and ), and Ú and Ù draw a tall { and }. Each glyph is drawn
            ' into the 50 by 100 scratch bitmap, shifted left so it sits at the bitmap's edge. The
            ' bitmap is then scaled to 50 by 200 at yy - 12, so the bracket reaches from a
            ' numerator down to a denominator.
            If Strings.Left(st, 1) = "Í" Then
                gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg12.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(imgg12, xx + bx + 5, yy - 12, 50, 200)
                bx = bx + 11
                cx = cx + 1
                GoTo nnn
            End If
            If Strings.Left(st, 1) = "Ì" Then
                gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg12.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(imgg12, xx + bx + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels, against 11 for opening brackets.
                bx = bx + 14 - 5 + 3
                cx = cx + 1
                GoTo nnn
            End If
            If Strings.Left(st, 1) = "Ú" Then
                gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg12.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(imgg12, xx + bx + 5, yy - 12, 50, 200)
                bx = bx + 11
                cx = cx + 1
                GoTo nnn
            End If
            If Strings.Left(st, 1) = "Ù" Then
                gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg12.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(imgg12, xx + bx + 3, yy - 12, 50, 200)
                bx = bx + 14 - 5 + 3
                cx = cx + 1
                GoTo nnn
            End If
            ' &text& draws a radical followed by text under an overline. The text between the two
            ' & markers is taken out, st is cut back to the closing & (removed at the end of the
            ' pass), and len + 2 spaces are added. A closing & must exist, because Strings.Left
            ' throws when IndexOf returns -1. For &3& bx grows by 1 * 16 + 24 = 40.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ja = st.IndexOf("&")
                stt = Strings.Left(st, ja)
                Dim sp As String = ""
                For k = 1 To stt.Length + 2
                    sp = sp & " "
                Next
                st = st.Remove(0, ja) & sp
                g.DrawString("√", fnt, Brushes.Black, xx + bx + 3, yy)
                g.DrawString(stt, fnt, Brushes.Black, xx + bx + 3 + 19, yy)
                ' The overline is measured back from the new bx by the text width, so for &3& it
                ' covers the last 16 of the 40 pixels.
                bx = bx + stt.Length * 16 + 24
                cx = cx + stt.Length + 1
                g.DrawLine(pen1b, xx + bx - stt.Length * 16, yy + 1, xx + bx, yy + 1)
            Else
                ' @text@ draws the enclosed run as one string at 16 pixels per character, so a
                ' multi-character group skips the per-character spacing rules.
                If Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) & "   "
                    ja = st.IndexOf("@")
                    stt = Strings.Left(st, ja)
                    Dim sp As String = ""
                    For k = 1 To stt.Length + 2
                        sp = sp & " "
                    Next
                    st = st.Remove(0, ja) & sp
                    g.DrawString(stt, fnt, Brushes.Black, xx + bx + 3, yy)
                    bx = bx + stt.Length * 16
                    cx = cx + stt.Length
                Else
                    ' ¢text¢ draws the run the way @ does, then draws an arc above it. The arc's
                    ' 24-pixel box is placed near the middle of the run; starting at 185 degrees
                    ' and sweeping 170, the arc traces the upper half of the ellipse.
                    If Strings.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        ja = st.IndexOf("¢")
                        stt = Strings.Left(st, ja)
                        Dim sp As String = ""
                        For k = 1 To stt.Length + 2
                            sp = sp & " "
                        Next
                        st = st.Remove(0, ja) & sp
                        g.DrawString(stt, fnt, Brushes.Black, xx + bx + 3, yy)
                        bx = bx + stt.Length * 16
                        cx = cx + stt.Length
                        g.DrawArc(pen1b, xx + bx - stt.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                    Else
                        ' Æ draws a plus above a minus, 10 pixels apart, as a single sign 17
                        ' pixels wide.
                        If Strings.Left(st, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, xx + bx + 3, yy - 2)
                            g.DrawString("-", fnt, Brushes.Black, xx + bx + 3, yy + 8)
                            bx = bx + 17
                            cx = cx + 1
                        Else
                            ' ^ draws a small 2 as a squared exponent. Ò and Ó draw a 2 and a 3
                            ' twelve pixels higher, level with fraction numerators.
                            If Strings.Left(st, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + bx + 3, yy)
                                bx = bx + 12
                                cx = cx + 1
                            Else
                                If Strings.Left(st, 1) = "Ò" Then
                                    g.DrawString("2", fntt, Brushes.Black, xx + bx + 3, yy - 12)
                                    bx = bx + 12
                                    cx = cx + 1
                                Else
                                    If Strings.Left(st, 1) = "Ó" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + bx + 3, yy - 12)
                                        bx = bx + 12
                                        cx = cx + 1
                                    Else
                                        ' #num/den# draws a fraction. The text before / becomes
                                        ' stq, the numerator, and the text up to the closing #
                                        ' becomes str, the denominator. st is cut back to that
                                        ' closing #, which the final Remove of the pass drops, and
                                        ' is padded with spaces. Both the / and the closing # must
                                        ' be present. In -#3/2#x the minus is drawn as an ordinary
                                        ' character, this branch draws 3 over 2, and x follows as
                                        ' a letter.
                                        If Strings.Left(st, 1) = "#" Then
                                            st = st.Remove(0, 1) & "  "
                                            ja = st.IndexOf("/")
                                            Dim stq As String = Strings.Left(st, ja)
                                            st = st.Remove(0, ja + 1) & "                   　  "
                                            ja = st.IndexOf("#")
                                            Dim str As String = Strings.Left(st, ja)
                                            st = st.Remove(0, ja) & "                    　 "
                                            ' Leaves two pixels of space before every fraction.
                                            bx = bx + 2
                                            ' A numerator of 0 is drawn as a plain 0, and a
                                            ' denominator of 1 draws the numerator alone as an
                                            ' integer. Because the zero test comes first, #0/1#
                                            ' draws 0.
                                            If stq = "0" Then
                                                g.DrawString("0", fnt, Brushes.Black, xx + bx, yy)
                                                bx = bx + 15
                                                cx = cx + 1
                                            ElseIf str = "1" Then
                                                g.DrawString(stq, fnt, Brushes.Black, xx + bx, yy)
                                                bx = bx + stq.Length * 15
                                                cx = cx + stq.ToString.Length
                                            Else
                                                ' When the numerator is shorter than the
                                                ' denominator, the bar and the advance follow the
                                                ' denominator's length. The numerator is pushed
                                                ' right by max, 7 pixels per character of
                                                ' difference. For #1/12#, max = 7 and ja = 2 * 13 +
                                                ' 5 = 31, so the bar runs from bx + 5 to bx + 44 and
                                                ' bx grows by 43.
                                                If stq.ToString.Length < str.ToString.Length Then
                                                    Dim max As Integer = (str.ToString.Length - stq.ToString.Length) * 7
                                                    Dim bbx As Integer = xx + bx + 5
                                                    Dim rut, ruts, ruts2 As Integer
                                                    Dim ru As Integer = 0
                                                    rut = 0 : ruts = 0 : ruts2 = 0
                                                    For y As Integer = 0 To stq.Length - 1
                                                        ' A √ in the numerator is drawn and its position
                                                        ' remembered. s is where the radicand starts, and ss
                                                        ' counts the characters from √ to the end of the
                                                        ' numerator; these two values set the overline drawn
                                                        ' after the loop. ru and ruts2 record that a root
                                                        ' was seen.
                                                        If stq.Substring(y, 1) = "√" Then
                                                            g.DrawString("√", fnt, Brushes.Black, bbx + max, yy - 12)
                                                            rut = bbx + 15 + 5
                                                            bbx = bbx + 15 + 2
                                                            ru = 6
                                                            ruts2 = 2
                                                            s = bbx
                                                            ss = stq.Length - stq.IndexOf("√")
                                                        Else
                                                            ' Inside a numerator, Æ, ^ and letters are treated
                                                            ' as in running text, but at numerator height. The
                                                            ' step is 14 pixels for most characters and 10
                                                            ' pixels for ^.
                                                            If stq.Substring(y, 1) = "Æ" Then
                                                                g.DrawString("+", fnt, Brushes.Black, bbx + max, yy - 14)
                                                                g.DrawString("-", fnt, Brushes.Black, bbx + max, yy - 4)
                                                                bbx = bbx + 14
                                                            Else
                                                                If stq.Substring(y, 1) = "^" Then
                                                                    g.DrawString("2", fntt, Brushes.Black, bbx + max + 4, yy - 12)
                                                                    bbx = bbx + 10
                                                                Else
                                                                    If stq.Substring(y, 1) >= "a" And stq.Substring(y, 1) <= "z" Then
                                                                        g.DrawString(stq.Substring(y, 1), fntcc, Brushes.Black, bbx + max, yy - 12 - 5 + 2)
                                                                    Else
                                                                        g.DrawString(stq.Substring(y, 1), fnt, Brushes.Black, bbx + max, yy - 12)
                                                                    End If
                                                                    bbx = bbx + 14
                                                                End If
                                                            End If
                                                        End If
                                                        If ru = 6 Then
                                                            If stq.Substring(y, 1) = "+" Or stq.Substring(y, 1) = "-" Then
                                                                ruts = bbx + 5 - 14
                                                            End If
                                                        End If
                                                    Next
                                                    ' The root overline starts at the radicand and runs
                                                    ' 15 pixels per character from the √ onward, less 7
                                                    ' pixels. It is shifted right by the same max as the
                                                    ' numerator.
                                                    If stq.IndexOf("√") >= 0 Then
                                                        g.DrawLine(pen1b, s + max, yy - 11, s + max + 15 * ss - 7, yy - 11)
                                                    End If
                                                    ' Denominator characters are drawn at yy + 11, in
                                                    ' 15-pixel steps from bx + 5. Letters are set in
                                                    ' italic, and ^ is drawn as a small 2.
                                                    For z As Integer = 0 To str.Length - 1
                                                        If str.Substring(z, 1) >= "a" And str.Substring(z, 1) <= "z" Then
                                                            g.DrawString(str.Substring(z, 1), fntcc, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12 - 5 + 2)
                                                        Else
                                                            If str.Substring(z, 1) = "^" Then
                                                                g.DrawString("2", fntt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12 + 2)
                                                            Else
                                                                ' ß and á in a denominator draw a radical with an
                                                                ' overline 10 or 25 pixels long, and they set minas.
                                                                ' Every later plain denominator character in this
                                                                ' call is therefore drawn 4 pixels lower, under the
                                                                ' radical.
                                                                If str.Substring(z, 1) = "ß" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 8)
                                                                    minas = True
                                                                    g.DrawLine(pen1b, xx + bx + 15 + 15 * (z + 1), 25 + yy - 9, xx + bx + 15 + 15 * (z + 1) + 10, 25 + yy - 9)

                                                                Else
                                                                    If str.Substring(z, 1) = "á" Then
                                                                        g.DrawString("√", fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 8)
                                                                        minas = True
                                                                        g.DrawLine(pen1b, xx + bx + 15 + 15 * (z + 1), 25 + yy - 9, xx + bx + 15 + 15 * (z + 1) + 25, 25 + yy - 9)
                                                                    Else
                                                                        If minas = False Then
                                                                            g.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12)
                                                                            g.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12)
                                                                        Else
                                                                            g.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 8)
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' The bar width comes from the denominator length,
                                                    ' at 13 pixels per character plus 5, and cx grows by
                                                    ' the denominator length plus one.
                                                    ja = str.ToString.Length * 13 + 5
                                                    g.DrawLine(pen1b, xx + bx + 5, 25 + yy - 12, xx + bx + ja + 13, 25 + yy - 12)
                                                    bx = bx + ja + 7 + 5
                                                    cx = cx + str.ToString.Length + 1
                                                Else
                                                    ' When the numerator is at least as long as the
                                                    ' denominator, the numerator is drawn unshifted from
                                                    ' bx + 5 and max centres the denominator instead.
                                                    ' For #3/2#, max = 0 and ja = 1 * 14 + 5 = 19, so
                                                    ' the bar runs from bx + 5 to bx + 26, bx grows by
                                                    ' 26 and cx by 2.
                                                    Dim max As Integer = (stq.ToString.Length - str.ToString.Length) * 7
                                                    Dim bbx As Integer = xx + bx + 5
                                                    Dim rut, ruts, ruts2, ruts3 As Integer
                                                    Dim ru As Integer = 0
                                                    rut = 0 : ruts = 0 : ruts2 = 0 : ruts3 = 0
                                                    For y As Integer = 0 To stq.Length - 1
                                                        If stq.Substring(y, 1) = "√" Then
                                                            g.DrawString("√", fnt, Brushes.Black, bbx, yy - 12)
                                                            rut = bbx + 15 + 5
                                                            bbx = bbx + 15 + 2
                                                            ru = 6
                                                            ruts2 = 2
                                                        Else
                                                            If stq.Substring(y, 1) = "Æ" Then
                                                                g.DrawString("+", fnt, Brushes.Black, bbx, yy - 14)
                                                                g.DrawString("-", fnt, Brushes.Black, bbx, yy - 4)
                                                                bbx = bbx + 14
                                                            Else
                                                                If stq.Substring(y, 1) = "^" Then
                                                                    g.DrawString("2", fntt, Brushes.Black, bbx + 4, yy - 12)
                                                                    bbx = bbx + 10
                                                                Else
                                                                    If stq.Substring(y, 1) >= "a" And stq.Substring(y, 1) <= "z" Then
                                                                        g.DrawString(stq.Substring(y, 1), fntcc, Brushes.Black, bbx, yy - 12 - 5 + 2)
                                                                    Else
                                                                        g.DrawString(stq.Substring(y, 1), fnt, Brushes.Black, bbx, yy - 12)
                                                                    End If
                                                                    bbx = bbx + 14
                                                                End If
                                                            End If
                                                        End If
                                                        ' After a root, the first + or - sets ruts to the
                                                        ' pixel just before that sign, ending the radicand.
                                                        ' Each later sign moves ruts further right.
                                                        If ru = 6 Then
                                                            If stq.Substring(y, 1) = "+" Or stq.Substring(y, 1) = "-" Then
                                                                ruts = bbx + 5 - 14
                                                            End If
                                                        End If
                                                    Next
                                                    ' The overline starts at rut, just right of the
                                                    ' radical. It stops at ruts when a sign ended the
                                                    ' radicand, and otherwise runs to ruts3, the end of
                                                    ' the numerator. In √2+1 the line covers only the 2.
                                                    If ru = 6 Then
                                                        ruts3 = bbx + 5
                                                        If ruts3 > ruts And ruts > 0 Then
                                                            g.DrawLine(pen1b, rut, yy - 11, ruts, yy - 11)
                                                        Else
                                                            g.DrawLine(pen1b, rut, yy - 11, ruts3, yy - 11)
                                                        End If
                                                    End If
                                                    ' ruts2 shifts the denominator 2 pixels right when
                                                    ' the numerator holds a root, matching the extra
                                                    ' room the radical takes.
                                                    For z As Integer = 0 To str.Length - 1
                                                        If str.Substring(z, 1) >= "a" And str.Substring(z, 1) <= "z" Then
                                                            g.DrawString(str.Substring(z, 1), fntcc, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12 - 5 + 2)
                                                        Else
                                                            If str.Substring(z, 1) = "^" Then
                                                                g.DrawString("2", fntt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12 + 2)
                                                            Else
                                                                If str.Substring(z, 1) = "ß" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 8)
                                                                    minas = True
                                                                    g.DrawLine(pen1b, xx + bx + 15 + max + ruts2 + 15 * (z + 1), 25 + yy - 9, xx + bx + 15 + max + ruts2 + 15 * (z + 1) + 10, 25 + yy - 9)
                                                                Else
                                                                    If str.Substring(z, 1) = "á" Then
                                                                        g.DrawString("√", fnt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 8)
                                                                        minas = True
                                                                        g.DrawLine(pen1b, xx + bx + 15 + max + ruts2 + 15 * (z + 1), 25 + yy - 9, xx + bx + 15 + max + ruts2 + 15 * (z + 1) + 25, 25 + yy - 9)
                                                                    Else
                                                                        If minas = False Then
                                                                            g.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12)
                                                                        Else
                                                                            g.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 8)
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' ru adds 6 pixels to both the bar and the advance
                                                    ' when a root was drawn. The advance works out to
                                                    ' stq.Length * 14 + 12 + ru.
                                                    ja = stq.ToString.Length * 14 + 5
                                                    g.DrawLine(pen1b, xx + bx + 5, 25 + yy - 12, xx + bx + ja + 7 + ru, 25 + yy - 12)
                                                    bx = bx + ja + 7 + 5 + ru - 5
                                                    cx = cx + stq.ToString.Length + 1
                                                End If
                                            End If
                                        Else

                                            ' Any other character is drawn in the main face. A
                                            ' character of one Shift_JIS byte is half-width and
                                            ' advances 14 pixels and one unit. A two-byte
                                            ' character advances 28 pixels and two units, except
                                            ' the degree sign, which advances only 12 pixels.
                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + bx, yy)
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                bx = bx + 14
                                                cx = cx + 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    bx = bx + 12
                                                Else
                                                    bx = bx + 28
                                                End If
                                                cx = cx + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
' Every pass, including those that jump here, checks whether the line must wrap.
nnn:
            ' The line wraps when cx reaches twice su or bx passes 27 pixels per su; with su = 20
            ' that is 40 half-width units or 540 pixels.
            If cx >= su * 2 Or bx > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just handled, which is still at the
                ' front of st. A following 。，,｡ is drawn at the end of the current line. st is
                ' then padded and its front removed, so the Remove below drops the punctuation and
                ' no new line starts with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + bx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' ex records the width of the finished line. The new line starts 40 pixels down
                ' with bx and cx at zero.
                ex = bx
                cx = 0
                yy = yy + dx
                bx = 0
            End If
            ' Drops the character handled in this pass. For a multi-character token this is the
            ' closing marker that was left at the front.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are created on each call and disposed here.
        gg12.Dispose() : imgg12.Dispose()
    End Sub

    ''' <summary>
    ''' Draws markup on the answer sheet through g3, with gyou2's layout, wrapping and padding rules
    ''' but an If-Else chain in place of GoTo. Þ, Ý, ß and á have no branch of their own here, so
    ''' they fall to the final branch and are drawn as plain characters. The fraction token also
    ''' appends longer padding.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim bx, cx, dx, ex As Integer
        Dim imgg12 As New Bitmap(50, 100)
        Dim gg12 As Graphics = Graphics.FromImage(imgg12)
        dx = 40
        yy = 12 + yy
        bx = 0
        cx = 0
        Dim stt As String
        Dim i As Integer
        Dim ja As Integer
        For i = 1 To st.Length
            ' Each marker test sits in the Else of the one before it, so exactly one branch runs
            ' before the wrap check.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + bx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    bx = bx + 22
                Else
                    bx = bx + 15
                End If
                cx = cx + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + bx + 3, yy)
                    bx = bx + 12
                    cx = cx + 1
                Else
                    If Strings.Left(st, 1) = "¡" Then
                        g3.DrawString("4", fntt, Brushes.Black, xx + bx + 3, yy)
                        bx = bx + 12
                        cx = cx + 1
                    Else
                        If Strings.Left(st, 1) = "Í" Then
                            gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            gg12.DrawString("(", fnt, Brushes.Black, -7, 0)
                            g3.DrawImage(imgg12, xx + bx + 5, yy - 12, 50, 200)
                            bx = bx + 11
                            cx = cx + 1
                        Else
                            If Strings.Left(st, 1) = "Ì" Then
                                gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                gg12.DrawString(")", fnt, Brushes.Black, -4, 0)
                                g3.DrawImage(imgg12, xx + bx + 3, yy - 12, 50, 200)
                                bx = bx + 14 - 5 + 3
                                cx = cx + 1
                            Else
                                If Strings.Left(st, 1) = "Ú" Then
                                    gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    gg12.DrawString("{", fnt, Brushes.Black, -7, 0)
                                    g3.DrawImage(imgg12, xx + bx + 5, yy - 12, 50, 200)
                                    bx = bx + 11
                                    cx = cx + 1
                                Else
                                    If Strings.Left(st, 1) = "Ù" Then
                                        gg12.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        gg12.DrawString("}", fnt, Brushes.Black, -4, 0)
                                        g3.DrawImage(imgg12, xx + bx + 3, yy - 12, 50, 200)
                                        bx = bx + 14 - 5 + 3
                                        cx = cx + 1
                                    Else
                                        If Strings.Left(st, 1) = "&" Then
                                            st = st.Remove(0, 1) & "   "
                                            ja = st.IndexOf("&")
                                            stt = Strings.Left(st, ja)
                                            Dim sp As String = ""
                                            For k = 1 To stt.Length + 2
                                                sp = sp & " "
                                            Next
                                            st = st.Remove(0, ja) & sp
                                            g3.DrawString("√", fnt, Brushes.Black, xx + bx + 3, yy)
                                            g3.DrawString(stt, fnt, Brushes.Black, xx + bx + 3 + 19, yy)
                                            bx = bx + stt.Length * 16 + 24
                                            cx = cx + stt.Length + 1
                                            g3.DrawLine(pen1b, xx + bx - stt.Length * 16, yy + 1, xx + bx, yy + 1)
                                        Else
                                            If Strings.Left(st, 1) = "@" Then
                                                st = st.Remove(0, 1) & "   "
                                                ja = st.IndexOf("@")
                                                stt = Strings.Left(st, ja)
                                                Dim sp As String = ""
                                                For k = 1 To stt.Length + 2
                                                    sp = sp & " "
                                                Next
                                                st = st.Remove(0, ja) & sp
                                                g3.DrawString(stt, fnt, Brushes.Black, xx + bx + 3, yy)
                                                bx = bx + stt.Length * 16
                                                cx = cx + stt.Length
                                            Else
                                                If Strings.Left(st, 1) = "¢" Then
                                                    st = st.Remove(0, 1) & "   "
                                                    ja = st.IndexOf("¢")
                                                    stt = Strings.Left(st, ja)
                                                    Dim sp As String = ""
                                                    For k = 1 To stt.Length + 2
                                                        sp = sp & " "
                                                    Next
                                                    st = st.Remove(0, ja) & sp
                                                    g3.DrawString(stt, fnt, Brushes.Black, xx + bx + 3, yy)
                                                    bx = bx + stt.Length * 16
                                                    cx = cx + stt.Length
                                                    g3.DrawArc(pen1b, xx + bx - stt.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                                Else
                                                    If Strings.Left(st, 1) = "Æ" Then
                                                        g3.DrawString("+", fnt, Brushes.Black, xx + bx + 3, yy - 2)
                                                        g3.DrawString("-", fnt, Brushes.Black, xx + bx + 3, yy + 8)
                                                        bx = bx + 17
                                                        cx = cx + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "^" Then
                                                            g3.DrawString("2", fntt, Brushes.Black, xx + bx + 3, yy)
                                                            bx = bx + 12
                                                            cx = cx + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ò" Then
                                                                g3.DrawString("2", fntt, Brushes.Black, xx + bx + 3, yy - 12)
                                                                bx = bx + 12
                                                                cx = cx + 1
                                                            Else
                                                                If Strings.Left(st, 1) = "Ó" Then
                                                                    g3.DrawString("3", fntt, Brushes.Black, xx + bx + 3, yy - 12)
                                                                    bx = bx + 12
                                                                    cx = cx + 1
                                                                Else
                                                                    ' The fraction branch matches gyou2's branch except
                                                                    ' for the amount of padding appended to st.
                                                                    If Strings.Left(st, 1) = "#" Then
                                                                        st = st.Remove(0, 1) & "  "
                                                                        ja = st.IndexOf("/")
                                                                        Dim stq As String = Strings.Left(st, ja)
                                                                        st = st.Remove(0, ja + 1) & "                                       　  "
                                                                        ja = st.IndexOf("#")
                                                                        Dim str As String = Strings.Left(st, ja)
                                                                        st = st.Remove(0, ja) & "                                    　 "
                                                                        bx = bx + 2
                                                                        If stq = "0" Then
                                                                            g3.DrawString("0", fnt, Brushes.Black, xx + bx, yy)
                                                                            bx = bx + 15
                                                                            cx = cx + 1
                                                                        ElseIf str = "1" Then
                                                                            g3.DrawString(stq, fnt, Brushes.Black, xx + bx, yy)
                                                                            bx = bx + stq.Length * 15
                                                                            cx = cx + stq.ToString.Length
                                                                        Else
                                                                            If stq.ToString.Length < str.ToString.Length Then
                                                                                Dim max As Integer = (str.ToString.Length - stq.ToString.Length) * 7
                                                                                Dim bbx As Integer = xx + bx + 5
                                                                                Dim rut, ruts, ruts2 As Integer
                                                                                Dim ru As Integer = 0
                                                                                rut = 0 : ruts = 0 : ruts2 = 0
                                                                                For y As Integer = 0 To stq.Length - 1
                                                                                    If stq.Substring(y, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, bbx + max, yy - 12)
                                                                                        rut = bbx + 15 + 5
                                                                                        bbx = bbx + 15 + 2
                                                                                        ru = 6
                                                                                        ruts2 = 2
                                                                                    Else
                                                                                        If stq.Substring(y, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, bbx + max, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, bbx + max, yy - 4)
                                                                                            bbx = bbx + 14
                                                                                        Else
                                                                                            If stq.Substring(y, 1) = "^" Then
                                                                                                ' Here the exponent 2 sits 2 pixels lower than in
                                                                                                ' gyou2's numerator.
                                                                                                g3.DrawString("2", fntt, Brushes.Black, bbx + max + 4, yy - 12 + 2)
                                                                                                bbx = bbx + 10
                                                                                            Else
                                                                                                If stq.Substring(y, 1) >= "a" And stq.Substring(y, 1) <= "z" Then
                                                                                                    g3.DrawString(stq.Substring(y, 1), fntcc, Brushes.Black, bbx + max, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(stq.Substring(y, 1), fnt, Brushes.Black, bbx + max, yy - 12)
                                                                                                End If
                                                                                                bbx = bbx + 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If ru = 6 Then
                                                                                        If stq.Substring(y, 1) = "+" Or stq.Substring(y, 1) = "-" Then
                                                                                            ruts = bbx + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' In this branch the denominator handles only
                                                                                ' letters, ^ and plain characters, and it has no
                                                                                ' minas offset.
                                                                                For z As Integer = 0 To str.Length - 1
                                                                                    If str.Substring(z, 1) >= "a" And str.Substring(z, 1) <= "z" Then
                                                                                        g3.DrawString(str.Substring(z, 1), fntcc, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        If str.Substring(z, 1) = "^" Then
                                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12 + 2)
                                                                                        Else
                                                                                            g3.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + 15 * z, 23 + yy - 12)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ja = str.ToString.Length * 13 + 5
                                                                                g3.DrawLine(pen1b, xx + bx + 5, 25 + yy - 12, xx + bx + ja + 13, 25 + yy - 12)
                                                                                bx = bx + ja + 7 + 5
                                                                                cx = cx + str.ToString.Length + 1
                                                                            Else
                                                                                Dim max As Integer = (stq.ToString.Length - str.ToString.Length) * 7
                                                                                Dim bbx As Integer = xx + bx + 5
                                                                                Dim rut, ruts, ruts2, ruts3 As Integer
                                                                                Dim ru As Integer = 0
                                                                                rut = 0 : ruts = 0 : ruts2 = 0 : ruts3 = 0
                                                                                For y As Integer = 0 To stq.Length - 1
                                                                                    If stq.Substring(y, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, bbx, yy - 12)
                                                                                        rut = bbx + 15 + 5
                                                                                        bbx = bbx + 15 + 2
                                                                                        ru = 6
                                                                                        ruts2 = 2
                                                                                    Else
                                                                                        If stq.Substring(y, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, bbx, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, bbx, yy - 4)
                                                                                            bbx = bbx + 14
                                                                                        Else
                                                                                            If stq.Substring(y, 1) = "^" Then
                                                                                                g3.DrawString("2", fntt, Brushes.Black, bbx + 4, yy - 12)
                                                                                                bbx = bbx + 10
                                                                                            Else
                                                                                                If stq.Substring(y, 1) >= "a" And stq.Substring(y, 1) <= "z" Then
                                                                                                    g3.DrawString(stq.Substring(y, 1), fntcc, Brushes.Black, bbx, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(stq.Substring(y, 1), fnt, Brushes.Black, bbx, yy - 12)
                                                                                                End If
                                                                                                bbx = bbx + 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If ru = 6 Then
                                                                                        If stq.Substring(y, 1) = "+" Or stq.Substring(y, 1) = "-" Then
                                                                                            ruts = bbx + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                If ru = 6 Then
                                                                                    ruts3 = bbx + 5
                                                                                    If ruts3 > ruts And ruts > 0 Then
                                                                                        g3.DrawLine(pen1b, rut, yy - 11, ruts, yy - 11)
                                                                                    Else
                                                                                        g3.DrawLine(pen1b, rut, yy - 11, ruts3, yy - 11)
                                                                                    End If
                                                                                End If
                                                                                For z As Integer = 0 To str.Length - 1
                                                                                    If str.Substring(z, 1) >= "a" And str.Substring(z, 1) <= "z" Then
                                                                                        g3.DrawString(str.Substring(z, 1), fntcc, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        If str.Substring(z, 1) = "^" Then
                                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12 + 2)
                                                                                        Else
                                                                                            g3.DrawString(str.Substring(z, 1), fnt, Brushes.Black, xx + bx + 5 + max + ruts2 + 15 * z, 23 + yy - 12)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ja = stq.ToString.Length * 14 + 5
                                                                                g3.DrawLine(pen1b, xx + bx + 5, 25 + yy - 12, xx + bx + ja + 7 + ru, 25 + yy - 12)
                                                                                bx = bx + ja + 7 + 5 + ru - 5
                                                                                cx = cx + stq.ToString.Length + 1
                                                                            End If
                                                                        End If
                                                                    Else

                                                                        g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + bx, yy)
                                                                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                            bx = bx + 14
                                                                            cx = cx + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "°" Then
                                                                                bx = bx + 12
                                                                            Else
                                                                                bx = bx + 28
                                                                            End If
                                                                            cx = cx + 2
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
            ' Same wrap rule as gyou2: with su = 15, the value Button7 passes, a line breaks at 30
            ' half-width units or 405 pixels.
            If cx >= su * 2 Or bx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + bx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ex = bx
                cx = 0
                yy = yy + dx
                bx = 0
            End If
            ' Consumes the front character of st. The loop count fixed at entry depends on the
            ' padding added by multi-character tokens.
            st = st.Remove(0, 1)
        Next
        gg12.Dispose() : imgg12.Dispose()
    End Sub

    ''' <summary>
    ''' Makes a problem aa(a v + b) + bb(c v + dai1), where every number is a nonzero single digit
    ''' of random sign, and writes it to dai. The collected answer (a aa + c bb) v + (b aa + dai1
    ''' bb) goes to kota. For a = 2, b = 3, aa = -1, c = -1, dai1 = 4, bb = 3, dai is
    ''' -(2x+3)+3(-x+4) and kota is -5x+9.
    ''' </summary>
    Sub Sikimoji41() 'ax+by
        ' The Integer dai1 declared here hides the String field dai1 for the rest of this routine.
        Dim a, b, c, aa, bb, dai1, kotax As Integer
        Dim kouhotu As String = ""
        Dim dai1x, dai1y, dai2x, dai2y, kotax1, jan As String
        dai1x = "" : dai1y = "" : dai2x = "" : dai2y = ""
        kotax1 = "" : jan = ""
        ' rnd.Next(0, 10) gives 0 to 9. Values 0 to 5 pick x, and the others pick a, b, ab or x^,
        ' which gyou2 draws as x with a small 2.
        aa = rnd.Next(0, 10)
        If aa >= 0 And aa <= 5 Then
            kouhotu = "x"
        ElseIf aa = 6 Then
            kouhotu = "a"
        ElseIf aa = 7 Then
            kouhotu = "b"
        ElseIf aa = 8 Then
            kouhotu = "ab"
        ElseIf aa = 9 Then
            kouhotu = "x^"
        End If
        ' rnd.Next(1, 10) gives 1 to 9 and a coin flip negates it, so no coefficient is ever zero.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' A coefficient of 1 shows only the variable and -1 only a minus sign; any other value
        ' shows its digits before the variable.
        Select Case (a)
            Case Is < -1
                dai1x = a.ToString & kouhotu
            Case -1
                dai1x = "-" & kouhotu
            Case 1
                dai1x = kouhotu
            Case Is > 1
                dai1x = a.ToString & kouhotu
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' The constant always carries its sign, so it can follow the variable term directly.
        If b < 0 Then
            dai1y = b.ToString
        Else
            dai1y = "+" & b.ToString
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        Select Case (c)
            Case Is < -1
                jan = c.ToString & kouhotu
            Case -1
                jan = "-" & kouhotu
            Case 1
                jan = kouhotu
            Case Is > 1
                jan = c.ToString & kouhotu
        End Select
        dai1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then dai1 = -1 * dai1
        If dai1 < 0 Then
            dai2y = dai1.ToString
        Else
            dai2y = "+" & dai1.ToString
        End If
        ' aa multiplies the first bracket: 1 gives a bare ( and -1 gives -(.
        aa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then aa = -1 * aa
        Select Case (aa)
            Case Is < -1
                dai2x = aa.ToString & "("
            Case -1
                dai2x = "-("
            Case 1
                dai2x = "("
            Case Is > 1
                dai2x = aa.ToString & "("
        End Select
        ' bb multiplies the second bracket and always carries a sign, giving +( for 1, because it
        ' follows the first bracket.
        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then bb = -1 * bb
        Select Case (bb)
            Case Is < -1
                kotax1 = bb.ToString & "("
            Case -1
                kotax1 = "-("
            Case 1
                kotax1 = "+("
            Case Is > 1
                kotax1 = "+" & bb.ToString & "("
        End Select
        ' The problem string is the outer factor, the first bracket, the signed second factor and
        ' then the second bracket.
        dai = dai2x & dai1x & dai1y & ")" & kotax1 & jan & dai2y & ")"
        ' Coefficient of the variable after both brackets are expanded.
        kotax = a * aa + c * bb
        ' A zero coefficient leaves kota empty, so the constant alone forms the answer.
        Select Case (kotax)
            Case Is < -1
                kota = kotax.ToString & kouhotu
            Case -1
                kota = "-" & kouhotu
            Case 0
                kota = ""
            Case 1
                kota = kouhotu
            Case Is > 1
                kota = kotax.ToString & kouhotu
        End Select
        ' Constant after expansion. A zero constant gives 0 when kota is still empty, and a
        ' positive constant gets a + only when a variable term comes before it.
        kotax = b * aa + dai1 * bb
        Select Case (kotax)
            Case Is < 0
                kota = kota & kotax.ToString
            Case 0
                If kota = "" Then
                    kota = "0"
                End If
            Case Is > 0
                If kota = "" Then
                    kota = kotax.ToString
                Else
                    kota = kota & "+" & kotax.ToString
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes a problem kyou(a/b v + e/f) + chin(c/d v + aa/ee), where kyou and chin are
    ''' single-digit integers and each n/d fraction has n from 1 to 9 of random sign, d from 1 to 9,
    ''' and is reduced. Fractions are written in # markup. dai gets the problem, and kota gets the
    ''' collected answer with each part put over a common denominator and reduced.
    ''' </summary>
    Sub Sikimoji42() '#a/b#x + #a/b#
        ' a/b and e/f are the coefficient and constant of the first bracket; c/d and aa/ee are
        ' those of the second.
        Dim a, b, c, d, e, f, aa, bb, cc, ee As Integer
        Dim minus As Boolean = False
        Dim minus1 As Boolean = False
        Dim minus2 As Boolean = False
        Dim minus3 As Boolean = False
        Dim mis As String = ""
        Dim sgn As String = ""
        Dim dai1x, dai1y, dai2x, dai2y, kotax1, jan As String
        Dim kyou, chin As Integer
        Dim yy As Integer
        dai1x = "" : dai1y = "" : dai2x = "" : dai2y = "" : kotax1 = "" : jan = ""
        aa = rnd.Next(0, 10)
        If aa >= 0 And aa <= 5 Then
            mis = "x"
        ElseIf aa = 6 Then
            mis = "a"
        ElseIf aa = 7 Then
            mis = "b"
        ElseIf aa = 8 Then
            mis = "ab"
        ElseIf aa = 9 Then
            mis = "x^"
        End If
        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        bb = a : cc = b
        yy = 1
        ' Finds the greatest common divisor by trying every i from 1 to 20 and keeping the last
        ' one that divides both values; with values of at most 9 this is the gcd. Mod still gives
        ' zero for a negative numerator, so the sign does not matter.
        For i = 1 To 20
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        ' Division by the gcd is exact, so the Double produced by / converts back to Integer
        ' unchanged; -6/4 becomes -3/2.
        bb = bb / yy : cc = cc / yy
        ' A denominator of 1 prints as an integer coefficient and sets minus, which records that
        ' this term has no fraction. Otherwise the sign goes in front of the # markup, so -3/2
        ' with x gives -#3/2#x.
        If cc = 1 Then
            Select Case (bb)
                Case Is < -1
                    dai1x = bb.ToString & mis
                Case -1
                    dai1x = "-" & mis
                Case 1
                    dai1x = mis
                Case Is > 1
                    dai1x = bb.ToString & mis
            End Select
            minus = True
        Else
            If a < 0 Then sgn = "-" Else sgn = ""
            dai1x = sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#" & mis
            minus = False
        End If

        ' The reduced values replace a and b, so the answer is computed from the numbers shown.
        a = bb : b = cc : c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c

        d = rnd.Next(1, 10)
        bb = c : cc = d
        yy = 1
        For i = 1 To 20
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        bb = bb / yy : cc = cc / yy
        If cc = 1 Then
            Select Case (bb)
                Case Is < -1
                    dai1y = bb.ToString & mis
                Case -1
                    dai1y = "-" & mis
                Case 1
                    dai1y = mis
                Case Is > 1
                    dai1y = bb.ToString & mis
            End Select
            minus1 = True
        Else
            If c < 0 Then sgn = "-" Else sgn = ""
            dai1y = sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#" & mis
            minus1 = False
        End If
        c = bb : d = cc
        ' Constants are drawn from 1 to 9 with a random sign and reduced in the same way. A
        ' positive constant gets a leading + because it follows the variable term.
        e = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then e = -1 * e

        f = rnd.Next(1, 10)
        bb = e : cc = f
        yy = 1
        For i = 1 To 20
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        bb = bb / yy : cc = cc / yy
        If cc = 1 Then
            Select Case (bb)
                Case Is < 0
                    dai2x = bb.ToString
                Case 0
                    dai2x = ""
                Case Is > 0
                    dai2x = "+" & bb.ToString
            End Select
            minus2 = True
        Else
            If e < 0 Then sgn = "-" Else sgn = "+"
            dai2x = sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            minus2 = False
        End If

        e = bb : f = cc
        aa = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then aa = -1 * aa

        ee = rnd.Next(1, 10)
        bb = aa : cc = ee
        yy = 1
        For i = 1 To 20
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        bb = bb / yy : cc = cc / yy
        If cc = 1 Then
            Select Case (bb)
                Case Is < 0
                    dai2y = bb.ToString
                Case 0
                    dai2y = ""
                Case Is > 0
                    dai2y = "+" & bb.ToString
            End Select
            minus3 = True
        Else
            If aa < 0 Then sgn = "-" Else sgn = "+"
            dai2y = sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            minus3 = False
        End If
        aa = bb : ee = cc
        ' Outer multipliers: kyou, in front of the first bracket, shows nothing for 1 and only -
        ' for -1, while chin always carries a sign.
        kyou = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then kyou = -1 * kyou
        Select Case (kyou)
            Case Is < -1
                jan = kyou.ToString
            Case -1
                jan = "-"
            Case 1
                jan = ""
            Case Is > 1
                jan = kyou.ToString
        End Select
        chin = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then chin = -1 * chin
        Select Case (chin)
            Case Is < -1
                kotax1 = chin.ToString
            Case -1
                kotax1 = "-"
            Case 1
                kotax1 = "+"
            Case Is > 1
                kotax1 = "+" & chin.ToString
        End Select

        ' A bracket whose two terms are both integers uses plain parentheses. Otherwise it uses
        ' the tall Í and Ì markers, which gyou2 stretches to span a fraction.
        If minus And minus2 Then
            dai = jan & "(" & dai1x & dai2x & ")"
        Else
            dai = jan & "Í" & dai1x & dai2x & "Ì"
        End If
        If minus1 And minus3 Then
            dai = dai & kotax1 & "(" & dai1y & dai2y & ")"
        Else
            dai = dai & kotax1 & "Í" & dai1y & dai2y & "Ì"
        End If

        ' Coefficient of the variable, kyou a/b + chin c/d, over the common denominator b d.
        bb = kyou * a * d + chin * c * b : cc = b * d
        If cc < 0 Then bb = -1 * bb : cc = -1 * cc
        yy = 1
        ' Reduction here tries divisors up to 100, because b d can reach 81.
        For i = 1 To 100
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        bb = bb / yy : cc = cc / yy
        ' Example: kyou = 2, first bracket -3/2 and 3, chin = -1, second bracket 2 and -5, shown
        ' as 2Í-#3/2#x+3Ì-(2x-5). Then bb = 2 * -3 * 1 + -1 * 2 * 2 = -10 and cc = 2, which reduce
        ' to -5, so kota starts -5x. The constant is 2 * 3 * 1 + -1 * -5 * 1 = 11 over 1, giving
        ' -5x+11.
        If cc = 1 Then
            Select Case (bb)
                Case Is < -1
                    kota = bb.ToString & mis
                Case -1
                    kota = "-" & mis
                Case 0
                    kota = ""
                Case 1
                    kota = mis
                Case Is > 1
                    kota = bb.ToString & mis
            End Select
        Else
            If bb < 0 Then sgn = "-" Else sgn = ""
            kota = sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#" & mis
            ' A zero numerator clears the variable term, so the constant stands alone.
            If bb = 0 Then kota = ""
        End If
        ' Constant term kyou e/f + chin aa/ee over f ee, reduced the same way.
        bb = kyou * e * ee + chin * aa * f : cc = f * ee
        If cc < 0 Then bb = -1 * bb : cc = -1 * cc
        yy = 1
        For i = 1 To 100
            If bb Mod i = 0 And cc Mod i = 0 Then
                yy = i
            End If
        Next
        bb = bb / yy : cc = cc / yy
        ' An integer constant is appended with its sign, or shown alone when kota is empty; when
        ' both parts are zero the answer is 0.
        If cc = 1 Then
            Select Case (bb)
                Case Is < 0
                    kota = kota & bb.ToString
                Case 0
                    If kota = "" Then
                        kota = "0"
                    End If
                Case Is > 0
                    If kota = "" Then
                        kota = bb.ToString
                    Else
                        kota = kota & "+" & bb.ToString
                    End If
            End Select
        Else
            ' A fractional constant has its sign placed before the # markup, and a positive one
            ' gets no + when it begins the answer.
            If bb < 0 Then sgn = "-" Else sgn = "+"
            Select Case (bb)
                Case Is < 0
                    kota = kota & sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                Case 0
                    If kota = "" Then
                        kota = "0"
                    End If
                Case Is > 0
                    If kota = "" Then
                        kota = "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                    Else
                        kota = kota & sgn & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Makes a problem e/g(a v + c) + f/h(b v + d), with integer brackets and reduced fractional
    ''' outer factors, and writes the collected answer to kota. The Do loop redraws the whole
    ''' problem until minusx shows that some part of an answer came out fractional and the final
    ''' constant numerator is less than 50 in size.
    ''' </summary>
    Sub Sikimoji43() '#a/b#x + #a/b# or #a/b# x+#a/b#
        Dim a, b, c, d, e, f, g, h, aa, bb, cc As Integer
        Dim minusx As Boolean = False
        Dim mis As String = ""
        Dim kouhotu, dai1x, dai1y, dai2x, dai2y, kotax, jan As String
        Dim yy As Integer
        kouhotu = "" : dai1x = "" : dai1y = "" : dai2x = "" : dai2y = "" : kotax = "" : jan = ""
        aa = rnd.Next(0, 10)
        If aa >= 0 And aa <= 5 Then
            kouhotu = "x"
        ElseIf aa = 6 Then
            kouhotu = "a"
        ElseIf aa = 7 Then
            kouhotu = "b"
        ElseIf aa = 8 Then
            kouhotu = "ab"
        ElseIf aa = 9 Then
            kouhotu = "x^"
        End If

        ' Example: e/g = 2/4, shown as #1/2#, a = 2, c = -4, f/h = -3/1, b = 1, d = 5 give
        ' #1/2#(2x-4)-3(x+5). The variable part is (1*2*1 + -3*1*2)/2 = -2 and the constant is
        ' (1*-4*1 + -3*5*2)/2 = -17, giving -2x-17. Both are integers, so minusx stays False on a
        ' first attempt and another problem is drawn.
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
            Select Case (a)
                Case Is < -1
                    dai1x = a.ToString & kouhotu
                Case -1
                    dai1x = "-" & kouhotu
                Case 1
                    dai1x = kouhotu
                Case Is > 1
                    dai1x = a.ToString & kouhotu
            End Select

            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
            Select Case (b)
                Case Is < -1
                    dai2x = b.ToString & kouhotu
                Case -1
                    dai2x = "-" & kouhotu
                Case 1
                    dai2x = kouhotu
                Case Is > 1
                    dai2x = b.ToString & kouhotu
            End Select

            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            If c < 0 Then
                dai1y = c.ToString
            Else
                dai1y = "+" & c.ToString
            End If

            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d
            If d < 0 Then
                dai2y = d.ToString
            Else
                dai2y = "+" & d.ToString
            End If

            ' First outer factor: a numerator from 1 to 9 with random sign over 1 to 9, reduced.
            ' An integer 1 prints nothing and -1 prints only a minus.
            e = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then e = -1 * e
            g = rnd.Next(1, 10)
            bb = e : cc = g
            yy = 1
            For i = 1 To 20
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy

            If cc = 1 Then
                Select Case (bb)
                    Case Is < -1
                        kotax = bb.ToString
                    Case -1
                        kotax = "-"
                    Case 1
                        kotax = ""
                    Case Is > 0
                        kotax = bb.ToString
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = ""
                kotax = mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            End If
            ' The reduced values are kept for the answer arithmetic.
            e = bb : g = cc

            ' The second outer factor always carries a sign, because it follows the first bracket.
            f = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then f = -1 * f
            h = rnd.Next(1, 10)
            bb = f : cc = h
            yy = 1
            For i = 1 To 20
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy

            If cc = 1 Then
                Select Case (bb)
                    Case Is < -1
                        jan = bb.ToString
                    Case -1
                        jan = "-"
                    Case 1
                        jan = "+"
                    Case Is > 0
                        jan = "+" & bb.ToString
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = "+"
                jan = mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            End If
            f = bb : h = cc

            dai = kotax & "(" & dai1x & dai1y & ")" & jan & "(" & dai2x & dai2y & ")"

            ' Variable coefficient e a/g + f b/h = (e a h + f b g)/(g h), reduced with divisors up
            ' to 100.
            bb = e * a * h + f * b * g : cc = g * h
            If cc < 0 Then bb = -1 * bb : cc = -1 * cc
            yy = 1
            For i = 1 To 100
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy
            If cc = 1 Then
                Select Case (bb)
                    Case Is < -1
                        kota = bb.ToString & kouhotu
                    Case -1
                        kota = "-" & kouhotu
                    Case 0
                        kota = ""
                    Case 1
                        kota = kouhotu
                    Case Is > 1
                        kota = bb.ToString & kouhotu
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = ""
                kota = mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#" & kouhotu
                If bb = 0 Then kota = ""
                ' minusx is set False only before the loop and never cleared inside it. Once any
                ' attempt has produced a fraction, the loop ends as soon as the constant numerator
                ' is below 50.
                minusx = True
            End If
            ' Constant term (e c h + f d g)/(g h), reduced. bb keeps this value after the block
            ' for the loop's size test.
            bb = e * c * h + f * d * g : cc = g * h
            If cc < 0 Then bb = -1 * bb : cc = -1 * cc
            yy = 1
            For i = 1 To 100
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy
            If cc = 1 Then
                Select Case (bb)
                    Case Is < 0
                        kota = kota & bb.ToString
                    Case 0
                        If kota = "" Then
                            kota = "0"
                        End If
                    Case Is > 0
                        If kota = "" Then
                            kota = bb.ToString
                        Else
                            kota = kota & "+" & bb.ToString
                        End If
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = "+"
                Select Case (bb)
                    Case Is < 0
                        kota = kota & mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                    Case 0
                        If kota = "" Then
                            kota = "0"
                        End If
                    Case Is > 0
                        If kota = "" Then
                            kota = "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                        Else
                            kota = kota & mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
                        End If
                        minusx = True
                End Select
            End If
        Loop Until minusx And Math.Abs(bb) < 50
    End Sub

    ''' <summary>
    ''' Makes the same kind of problem as Sikimoji43, with outer factors built from numbers 1 to 6.
    ''' The answer is written as a single fraction whose numerator is the whole linear expression,
    ''' in # markup. The loop repeats until the common denominator, after the shared gcd of both
    ''' numerator parts and the denominator is divided out, is not 1.
    ''' </summary>
    Sub Sikimoji44() '#a/a#x+b and #a/a#x+b
        Dim a, b, c, d, e, f, g, h, aa, bb, cc, dd As Integer
        Dim mis As String = ""
        Dim kouhotu, dai1x, dai1y, dai2x, dai2y, kotax, chin As String
        Dim yy As Integer
        kouhotu = "" : dai1x = "" : dai1y = "" : dai2x = "" : dai2y = "" : kotax = "" : chin = ""
        aa = rnd.Next(0, 10)
        If aa >= 0 And aa <= 5 Then
            kouhotu = "x"
        ElseIf aa = 6 Then
            kouhotu = "a"
        ElseIf aa = 7 Then
            kouhotu = "b"
        ElseIf aa = 8 Then
            kouhotu = "ab"
        ElseIf aa = 9 Then
            kouhotu = "x^"
        End If

        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
            Select Case (a)
                Case Is < -1
                    dai1x = a.ToString & kouhotu
                Case -1
                    dai1x = "-" & kouhotu
                Case 1
                    dai1x = kouhotu
                Case Is > 1
                    dai1x = a.ToString & kouhotu
            End Select

            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
            Select Case (b)
                Case Is < -1
                    dai2x = b.ToString & kouhotu
                Case -1
                    dai2x = "-" & kouhotu
                Case 1
                    dai2x = kouhotu
                Case Is > 1
                    dai2x = b.ToString & kouhotu
            End Select

            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            If c < 0 Then
                dai1y = c.ToString
            Else
                dai1y = "+" & c.ToString
            End If

            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d
            If d < 0 Then
                dai2y = d.ToString
            Else
                dai2y = "+" & d.ToString
            End If

            ' Numerator and denominator of each outer factor come from 1 to 6, which keeps the
            ' common denominator g h at most 36.
            e = rnd.Next(1, 7) : If rnd.Next(0, 2) < 1 Then e = -1 * e
            g = rnd.Next(1, 7)
            bb = e : cc = g
            yy = 1
            For i = 1 To 20
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy

            If cc = 1 Then
                Select Case (bb)
                    Case Is < -1
                        kotax = bb.ToString
                    Case -1
                        kotax = "-"
                    Case 1
                        kotax = ""
                    Case Is > 0
                        kotax = bb.ToString
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = ""
                kotax = mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            End If
            e = bb : g = cc

            f = rnd.Next(1, 7) : If rnd.Next(0, 2) < 1 Then f = -1 * f
            h = rnd.Next(1, 7)
            bb = f : cc = h
            yy = 1
            For i = 1 To 20
                If bb Mod i = 0 And cc Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : cc = cc / yy

            If cc = 1 Then
                Select Case (bb)
                    Case Is < -1
                        chin = bb.ToString
                    Case -1
                        chin = "-"
                    Case 1
                        chin = "+"
                    Case Is > 0
                        chin = "+" & bb.ToString
                End Select
            Else
                If bb < 0 Then mis = "-" Else mis = "+"
                chin = mis & "#" & Math.Abs(bb).ToString & "/" & cc.ToString & "#"
            End If
            f = bb : h = cc

            dai = kotax & "(" & dai1x & dai1y & ")" & chin & "(" & dai2x & dai2y & ")"
            ' bb and dd are the variable and constant parts of the numerator over cc = g h, since
            ' e/g(a v + c) + f/h(b v + d) = ((e a h + f b g) v + (e c h + f d g))/(g h).
            bb = e * a * h + f * b * g
            dd = e * c * h + f * d * g
            cc = g * h
            If cc < 0 Then bb = -1 * bb : cc = -1 * cc : dd = -1 * dd
            yy = 1
            ' One gcd, tried up to 1000, is taken over all three values, so the fraction is
            ' reduced only by a factor that every part shares.
            For i = 1 To 1000
                If bb Mod i = 0 And cc Mod i = 0 And dd Mod i = 0 Then
                    yy = i
                End If
            Next
            bb = bb / yy : dd = dd / yy : cc = cc / yy
        Loop While cc = 1

        ' Example: #1/2#(x+3)+#1/3#(x-1) gives bb = 1*1*3 + 1*1*2 = 5, dd = 1*3*3 + 1*-1*2 = 7 and
        ' cc = 6. The gcd is 1, so kota becomes #5x+7/6#.
        If cc = 1 Then
            Select Case (bb)
                Case Is < -1
                    kota = bb.ToString & kouhotu
                Case -1
                    kota = "-" & kouhotu
                Case 0
                    kota = ""
                Case 1
                    kota = kouhotu
                Case Is > 1
                    kota = bb.ToString & kouhotu
            End Select
            If dd > 0 Then kota = kota & "+" & dd.ToString
            If dd <= 0 Then kota = kota & dd.ToString
        Else
            ' The constant is rendered first, with its sign, so it can be joined after the
            ' variable term inside the markup.
            If dd > 0 Then kota = "+" & dd.ToString
            If dd < 0 Then kota = dd.ToString
            If dd = 0 Then kota = ""
            If bb < 0 Then mis = "-" Else mis = ""
            ' The variable term is prefixed inside the # markup, giving #numerator/denominator#.
            ' With a zero variable part only the constant goes over cc, and with both parts zero
            ' the answer is 0.
            Select Case (bb)
                Case Is < -1
                    kota = "#" & bb.ToString & kouhotu & kota & "/" & cc.ToString & "#"
                Case -1
                    kota = "#-" & kouhotu & kota & "/" & cc.ToString & "#"
                Case 0
                    If kota = "" Then
                        kota = "0"
                    Else
                        kota = "#" & kota & "/" & cc.ToString & "#"
                    End If
                Case 1
                    kota = "#" & kouhotu & kota & "/" & cc.ToString & "#"
                Case Is > 1
                    kota = "#" & bb.ToString & kouhotu & kota & "/" & cc.ToString & "#"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Makes (a v + c)+(b v + d) with nonzero single digits of random sign and writes the collected
    ''' answer (a + b) v + (c + d) to kota. For a = 3, c = -2, b = -3, d = 5 the problem is
    ''' (3x-2)+(-3x+5), and because a + b = 0 the answer is just 3.
    ''' </summary>
    Sub Sikimoji45() '(a+b)+(x+y)
            Dim a, b, c, d, f As Integer
        Dim kotax, dai1x, dai2x, dai1y, dai2y As String
            kotax = "" : dai1x = "" : dai1y = "" : dai2x = "" : dai2y = ""
            Dim kouhotu As String = ""
            Dim aa As Integer
            aa = rnd.Next(0, 10)
            If aa >= 0 And aa <= 5 Then
                kouhotu = "x"
            ElseIf aa = 6 Then
                kouhotu = "a"
            ElseIf aa = 7 Then
                kouhotu = "b"
            ElseIf aa = 8 Then
                kouhotu = "ab"
            ElseIf aa = 9 Then
                kouhotu = "x^"
            End If
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case (a)
            Case Is < -1
                dai1x = a.ToString & kouhotu
            Case -1
                dai1x = "-" & kouhotu
            Case 1
                dai1x = kouhotu
            Case Is > 1
                dai1x = a.ToString & kouhotu
        End Select
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        Select Case (b)
            Case Is < -1
                dai2x = b.ToString & kouhotu
            Case -1
                dai2x = "-" & kouhotu
            Case 1
                dai2x = kouhotu
            Case Is > 1
                dai2x = b.ToString & kouhotu
        End Select

            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            If c < 0 Then
                dai1y = c.ToString
            Else
                dai1y = "+" & c.ToString
            End If
            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d
            If d < 0 Then
                dai2y = d.ToString
            Else
                dai2y = "+" & d.ToString
            End If
            dai = "(" & dai1x & dai1y & ")+(" & dai2x & dai2y & ")"
            f = a + b
        Select Case (f)
            Case Is < -1
                kotax = f.ToString & kouhotu
            Case -1
                kotax = "-" & kouhotu
            Case 0
                kotax = ""
            Case 1
                kotax = kouhotu
            Case Is > 1
                kotax = f.ToString & kouhotu
        End Select
            f = c + d
            ' When the variable cancels, the constant alone is the answer, 0 included. Otherwise a
            ' zero constant leaves only the variable term, and a positive constant gets a +.
            If a + b = 0 Then
            Select Case (f)
                Case Is < 0
                    kota = f.ToString
                Case 0
                    kota = "0"
                Case Is > 0
                    kota = f.ToString
            End Select
        Else
            Select Case (f)
                Case Is < 0
                    kota = kotax & f.ToString
                Case 0
                    kota = kotax
                Case Is > 0
                    kota = kotax & "+" & f.ToString
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Sikimoji45, but the second bracket is subtracted, so the answer is (a - b) v +
    ''' (c - d). For a = 2, c = 4, b = 5, d = -1 the problem is (2x+4)-(5x-1) and the answer is
    ''' -3x+5.
    ''' </summary>
    Sub Sikimoji46() '(a+b)-(x+y)
            Dim a, b, c, d, f As Integer
        Dim kotax, dai1x, dai2x, dai1y, dai2y As String
            kotax = "" : dai1x = "" : dai1y = "" : dai2x = "" : dai2y = ""
            Dim kouhotu As String = ""
            Dim aa As Integer
            aa = rnd.Next(0, 10)
            If aa >= 0 And aa <= 5 Then
                kouhotu = "x"
            ElseIf aa = 6 Then
                kouhotu = "a"
            ElseIf aa = 7 Then
                kouhotu = "b"
            ElseIf aa = 8 Then
                kouhotu = "ab"
            ElseIf aa = 9 Then
                kouhotu = "x^"
            End If
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case (a)
            Case Is < -1
                dai1x = a.ToString & kouhotu
            Case -1
                dai1x = "-" & kouhotu
            Case 1
                dai1x = kouhotu
            Case Is > 1
                dai1x = a.ToString & kouhotu
        End Select
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        Select Case (b)
            Case Is < -1
                dai2x = b.ToString & kouhotu
            Case -1
                dai2x = "-" & kouhotu
            Case 1
                dai2x = kouhotu
            Case Is > 1
                dai2x = b.ToString & kouhotu
        End Select

            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            If c < 0 Then
                dai1y = c.ToString
            Else
                dai1y = "+" & c.ToString
            End If
            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d
            If d < 0 Then
                dai2y = d.ToString
            Else
                dai2y = "+" & d.ToString
            End If
            dai = "(" & dai1x & dai1y & ")-(" & dai2x & dai2y & ")"
            f = a - b
        Select Case (f)
            Case Is < -1
                kotax = f.ToString & kouhotu
            Case -1
                kotax = "-" & kouhotu
            Case 0
                kotax = ""
            Case 1
                kotax = kouhotu
            Case Is > 1
                kotax = f.ToString & kouhotu
        End Select
            f = c - d
            ' If the variable cancels, the difference of the constants alone is the answer.
            If a - b = 0 Then
            Select Case (f)
                Case Is < 0
                    kota = f.ToString
                Case 0
                    kota = "0"
                Case Is > 0
                    kota = f.ToString
            End Select
        Else
            Select Case (f)
                Case Is < 0
                    kota = kotax & f.ToString
                Case 0
                    kota = kotax
                Case Is > 0
                    kota = kotax & "+" & f.ToString
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Makes one pair of linear expressions for column arithmetic, pads each so that variable terms
    ''' and constants fall in fixed columns, and computes both their sum and their difference. It
    ''' sets dai1 and dai2 to the operand lines and zan1 and zan2 to the +) and -) labels. kota1 and
    ''' kota2 get the plain answers, and kota11 and kota22 get the answers padded the same way.
    ''' </summary>
    Sub Sikimoji47() '縦書き計算
        Dim a, b, c, d, e As Integer
        Dim kotax, dai1x, dai2x, dai1y, dai2y, dai3, jan As String
        kotax = "" : dai1x = "" : dai1y = "" : dai2x = "" : dai2y = "" : dai3 = "" : jan = ""
        Dim kouhotu As String = ""
        Dim aa As Integer
        Dim yoko As String = ""
        aa = rnd.Next(0, 10)
        ' Only x, a or b is used here, with x chosen eight times in ten.
        If aa >= 0 And aa <= 7 Then
            kouhotu = "x"
        ElseIf aa = 8 Then
            kouhotu = "a"
        ElseIf aa = 9 Then
            kouhotu = "b"
        End If
        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case (a)
            Case Is < -1
                dai1x = a.ToString & kouhotu
            Case -1
                dai1x = "-" & kouhotu
            Case 1
                dai1x = kouhotu
            Case Is > 1
                dai1x = a.ToString & kouhotu
        End Select
        b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' b is kept off +1, so the first constant is never 0 or +1.
        If b = 1 Then b = -1
        If b < 0 Then
            dai1y = b.ToString
        Else
            dai1y = "+" & b.ToString
        End If

        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        Select Case (c)
            Case Is < -1
                dai2x = c.ToString & kouhotu
            Case -1
                dai2x = "-" & kouhotu
            Case 1
                dai2x = kouhotu
            Case Is > 1
                dai2x = c.ToString & kouhotu
        End Select
        ' rnd.Next(1, 20) - 10 gives -9 to 9, so the second constant can be 0, in which case it
        ' prints nothing.
        d = rnd.Next(1, 20) - 10
        Select Case (d)
            Case Is < 0
                dai2y = d.ToString
            Case 0
                dai2y = ""
            Case Is > 0
                dai2y = "+" & d.ToString
        End Select

        ' Pads the variable term to four characters and a two-character constant to three, so the
        ' operands line up. 3x becomes '  3x' and -2 becomes ' -2', giving '  3x -2'.
        Select Case (dai1x.Length)
            Case 1
                dai1x = "   " + dai1x
            Case 2
                dai1x = "  " + dai1x
            Case 3
                dai1x = " " + dai1x
        End Select
        Select Case (dai1y.Length)
            Case 2
                dai1y = " " + dai1y
        End Select
        ' Sets the String fields dai1 and dai2, which mon7 reads.
        dai1 = dai1x + dai1y

        Select Case (dai2x.Length)
            Case 1
                dai2x = "   " + dai2x
            Case 2
                dai2x = "  " + dai2x
            Case 3
                dai2x = " " + dai2x
        End Select
        Select Case (dai2y.Length)
            Case 2
                dai2y = " " + dai2y
        End Select
        dai2 = dai2x + dai2y

        ' Labels drawn beside the second operand: +) for the sum and -) for the difference.
        zan1 = "+)"

        kota1 = ""
        ' Constant of the sum. A zero leaves kota1 empty, and yoko gets the padded constant for
        ' the aligned version.
        e = b + d
        Select Case (e)
            Case Is < 0
                kota1 = e.ToString
            Case 0
                kota1 = ""
            Case Is > 0
                kota1 = "+" & e.ToString
        End Select
        Select Case (kota1.Length)
            Case 2
                yoko = " " + kota1
            Case 3
                yoko = kota1
        End Select
        ' The variable term of the sum is prefixed to the constant in kota1 and also kept on its
        ' own in dai3 for padding.
        e = a + c
        Select Case (e)
            Case Is < -1
                kota1 = e.ToString & kouhotu & kota1
                dai3 = e.ToString & kouhotu
            Case -1
                kota1 = "-" & kouhotu & kota1
                dai3 = "-" & kouhotu
            Case 0
                ' If both parts are zero, the answer is 0, right-aligned with six leading spaces.
                ' If only the variable cancels, the answer shows the constant without a + sign.
                ' The aligned form then leaves four spaces for the missing variable term and pads
                ' the constant to three characters.
                If kota1 = "" Then
                    kota1 = "0"
                    dai3 = "      0"
                Else
                    kota1 = ""
                    kota1 = (b + d).ToString
                    dai3 = "    "
                    yoko = ""
                    yoko = (b + d).ToString
                    Select Case yoko.Length
                        Case 1
                            yoko = "  " + yoko
                        Case 2
                            yoko = " " + yoko
                    End Select
                End If
            Case 1
                kota1 = kouhotu & kota1
                dai3 = kouhotu
            Case Is > 1
                kota1 = e.ToString & kouhotu & kota1
                dai3 = e.ToString & kouhotu
        End Select

        ' Applies the operands' four-character padding, and kota11 joins the padded variable and
        ' constant. For 3x-2 plus -x+5, kota1 is 2x+3 and kota11 is '  2x +3'.
        Select Case (dai3.Length)
            Case 1
                dai3 = "   " + dai3
            Case 2
                dai3 = "  " + dai3
            Case 3
                dai3 = " " + dai3
        End Select
        kota11 = dai3 + yoko


        ' Resets the scratch strings so that the difference is built on its own.
        dai3 = "" : yoko = ""

        zan2 = "-)"
        kota2 = ""
        ' The difference is built exactly like the sum, from b - d and a - c. For the same
        ' operands kota2 is 4x-7 and kota22 is '  4x -7'.
        e = b - d
        Select Case (e)
            Case Is < 0
                kota2 = e.ToString
            Case 0
                kota2 = ""
            Case Is > 0
                kota2 = "+" & e.ToString
        End Select
        Select Case (kota2.Length)
            Case 2
                yoko = " " + kota2
            Case 3
                yoko = kota2
        End Select

        e = a - c
        Select Case (e)
            Case Is < -1
                kota2 = e.ToString & kouhotu & kota2
                dai3 = e.ToString & kouhotu
            Case -1
                kota2 = "-" & kouhotu & kota2
                dai3 = "-" & kouhotu
            Case 0
                If kota2 = "" Then
                    kota2 = "0"
                    dai3 = "      0"
                Else
                    kota2 = ""
                    kota2 = (b - d).ToString
                    dai3 = "    "
                    yoko = ""
                    yoko = (b - d).ToString
                    Select Case yoko.Length
                        Case 1
                            yoko = "  " + yoko
                        Case 2
                            yoko = " " + yoko
                    End Select
                End If
            Case 1
                kota2 = kouhotu & kota2
                dai3 = kouhotu
            Case Is > 1
                kota2 = e.ToString & kouhotu & kota2
                dai3 = e.ToString & kouhotu
        End Select
        Select Case (dai3.Length)
            Case 1
                dai3 = "   " + dai3
            Case 2
                dai3 = "  " + dai3
            Case 3
                dai3 = " " + dai3
        End Select
        kota22 = dai3 + yoko
    End Sub
   


    ''' <summary>
    ''' Generates thirty problems with Sikimoji41, storing them in mondai(1..30) and their answers
    ''' in monkotas(1..30). It then draws the heading and problems (1) to (5) on the problem sheet.
    ''' monnum is set first so that Button7 and Button8 know which set is current.
    ''' </summary>
    Sub mon1()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 1
        ' Only the left 600 by 600 of the problem sheet is blanked. The answer sheet is blanked
        ' and shown empty, so no answers from an older set stay on screen.
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        ' Clearing mondai makes the repeat test compare only against problems from this run.
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
' A repeated problem jumps back here to draw again without advancing aa. Each slot therefore ends
' up with a problem that differs from everything stored in slots 1 to 29.
Sp:
            kota = "" : dai = "" : sdo = False
            Sikimoji41()
            ' Sikimoji41 leaves its result in the fields, and Me. selects those fields over the
            ' locals of the same names.
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        ' Problem i is drawn at x 50, y 100 i - 40, that is at 60, 160, ..., 460, and gyou2 adds
        ' 12 to y.
        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 20)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 20)
            End If
        Next
        ' The heading goes at the top-left corner, numbered with the set number in full-width
        ' digits.
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "１." & dai1, 20)
        ' Hands the updated bitmap to PictureBox1 for display.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same steps as mon1 with Sikimoji42, giving problems with fractional coefficients; monnum is
    ''' 2.
    ''' </summary>
    Sub mon2()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji42()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 20)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 20)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        ' The heading is drawn with su = 25, so it wraps later than the other sets' headings.
        gyou2(0, 0, "２." & dai1, 25)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same steps as mon1 with Sikimoji43. Problems are drawn with su = 25, which allows longer
    ''' lines before a wrap.
    ''' </summary>
    Sub mon3()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji43()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "３." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same steps as mon1 with Sikimoji44, whose answers are single fractions; monnum is 4.
    ''' </summary>
    Sub mon4()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 4
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji44()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "４." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same steps as mon1 with Sikimoji45, the addition of two brackets; monnum is 5.
    ''' </summary>
    Sub mon5()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 5
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji45()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "５." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Same steps as mon1 with Sikimoji46, the subtraction of two brackets; monnum is 6.
    ''' </summary>
    Sub mon6()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji46()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next


        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "６." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds thirty vertical problems with Sikimoji47 and lays out five of them twice. The left
    ''' column shows them as sums (1) to (5), and the right column shows the same operands as
    ''' differences (6) to (10). The two operand lines joined together serve as the repeat key in
    ''' mondai(1..30).
    ''' </summary>
    Sub mon7()
        Dim aa, bb, cc As Integer, dai, kota, dai1 As String, sdo As Boolean
        monnum = 7
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Only the left 230 pixels of the answer sheet are blanked, the same width Button7 clears.
        g3.FillRectangle(Brushes.White, 0, 0, 230, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            sdo = False
            Sikimoji47()
            ' The two lines joined form the key compared against earlier problems.
            dai = Me.dai1 + Me.dai2
            kota = kota1
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then sdo = True
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            ' Sum data go in slot aa and difference data in slot aa + 30; the operand lines go in
            ' mondai at aa + 30 and aa + 60.
            monkotas(aa) = kota1
            monkotas(aa + 30) = kota2
            monkota(aa) = kota11
            monkota(aa + 30) = kota22
            mondai(aa + 30) = Me.dai1
            mondai(aa + 60) = Me.dai2
            za(aa) = zan1
            za(aa + 30) = zan2
        Next

        ' Each problem takes a 100-pixel row. Its number is drawn at x 50 on the left or 320 on
        ' the right, its operand lines at x 136 or 406 on y and y + 25, with a rule beneath them.
        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") ", 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") ", 25)
            End If
            If i + 5 > 9 Then
                gyou2(306, 100 * i - 40, "(" & (i + 5).ToString & ") ", 25)
            Else
                gyou2(320, 100 * i - 40, "(" & (i + 5).ToString & ") ", 25)
            End If
            gyou2(136, 100 * i - 40, mondai(i + 30), 25)
            gyou2(136, 100 * i - 40 + 25, mondai(i + 60), 25)
            ' The rule under the second operand runs from x 100 to 260 at 100 i + 25, which is 65
            ' pixels below the first line's y.
            g.DrawLine(pen1b, 100, 100 * i + 25, 260, 100 * i + 25)
            ' The +) label sits to the left of the second operand line.
            gyou2(100, 100 * i - 40 + 25, za(i), 25)
            ' The right column repeats the same operands, labelled -) from za(i + 30).
            gyou2(406, 100 * i - 40, mondai(i + 30), 25)
            gyou2(406, 100 * i - 40 + 25, mondai(i + 60), 25)
            g.DrawLine(pen1b, 370, 100 * i + 25, 530, 100 * i + 25)
            gyou2(370, 100 * i - 40 + 25, za(i + 30), 25)
        Next
        dai1 = "　次の計算をしなさい。"
        gyou2(0, 0, "７." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Follows mon1's steps but calls Sikimoji47 and reads the dai and kota fields, and it sets
    ''' monnum to 7 as mon7 does.
    ''' </summary>
    Sub mon77()
        Dim aa, bb, cc As Integer
        Dim dai, kota, dai1 As String
        Dim sdo As Boolean
        monnum = 7
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g3.FillRectangle(Brushes.White, 0, 0, 300, 600)
        PictureBox3.Image = img3
        For i = 1 To 30
            mondai(i) = ""
        Next
        aa = 0
        For bb = 1 To 30
            aa = aa + 1
Sp:
            dai = "" : kota = "" : sdo = False
            Sikimoji47()
            dai = Me.dai
            kota = Me.kota
            For cc = 1 To 30 - 1
                If dai = mondai(cc) Then
                    sdo = True
                End If
            Next
            If sdo Then GoTo Sp
            mondai(aa) = dai
            monkotas(aa) = kota
        Next

        For i = 1 To 5
            If i > 9 Then
                gyou2(36, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            Else
                gyou2(50, 100 * i - 40, "(" & i.ToString & ") " & mondai(i), 25)
            End If
        Next
        dai1 = "　次の式を計算しなさい。"
        gyou2(0, 0, "７." & dai1, 20)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Buttons 1 to 6 each generate one set of the matching type, and Button11 generates the
    ''' vertical set.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        mon7()
    End Sub

    ''' <summary>
    ''' Generates a new set of the current type, then closes and shows Form42 and Form43 again.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' monnum 0 means no set has been made yet, and the message says so.
        If monnum = 0 Then
            MessageBox.Show("問題が選ばれていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Select Case (monnum)
            Case 1
                mon1()
            Case 2
                mon2()
            Case 3
                mon3()
            Case 4
                mon4()
            Case 5
                mon5()
            Case 6
                mon6()
            Case 7
                mon7()
        End Select
        ' Form42 and Form43 are closed and shown only after the new set is in the shared arrays.
        Form42.Close()
        Form42.Show()
        Form43.Close()
        Form43.Show()
    End Sub
    ''' <summary>
    ''' Draws the answers of the current set on the answer sheet through gyou23 with su = 15.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, 230, 600)

        Select Case (monnum)
            ' With no set generated, the labels (1), (6), (11), (16) and (21) are drawn with
            ' whatever monkotas holds at those indices.
            Case 0
                gyou23(5, 60, "(1) " + monkotas(1), 15)
                gyou23(5, 160, "(6) " + monkotas(6), 15)
                gyou23(-9, 260, "(11) " + monkotas(11), 15)
                gyou23(-9, 360, "(16) " + monkotas(16), 15)
                gyou23(-9, 460, "(21) " + monkotas(21), 15)
            ' For sets 1 to 6, answer i has its number at y 100 i - 80 and the answer 40 pixels
            ' below, so the sheet holds five answers.
            Case 1 To 6
                For i = 1 To 5
                    If i > 9 Then
                        gyou23(-14, 100 * i - 80, "(" + i.ToString + ") ", 15)
                        gyou23(0, 100 * i - 40, monkotas(i), 15)
                    Else
                        gyou23(0, 100 * i - 80, "(" + i.ToString + ") ", 15)
                        gyou23(0, 100 * i - 40, monkotas(i), 15)
                    End If
                Next
            ' For the vertical set, row i shows the sum as (i) and the difference from monkotas(i
            ' + 30) as (i + 5), matching mon7's two columns.
            Case 7
                For i = 1 To 5
                    If i > 9 Then
                        gyou23(-14, 100 * i - 80, "(" + i.ToString + ")" + monkotas(i), 15)
                        gyou23(-14, 100 * i - 40, "(" + (i + 5).ToString + ")" + monkotas(i + 30), 15)
                    Else
                        gyou23(0, 100 * i - 80, "(" + i.ToString + ")" + monkotas(i), 15)
                        gyou23(0, 100 * i - 40, "(" + (i + 5).ToString + ")" + monkotas(i + 30), 15)
                    End If
                Next
        End Select
        ' Reassigns img3 so that PictureBox3 shows the newly drawn answers.
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' After a Yes/No prompt, copies the problem image to the clipboard. The True argument asks for
    ''' the data to stay on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim res As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Same prompt and copy, for the answer image.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim res As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox3
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Closing this form also closes Form42 and Form43.
    ''' </summary>
    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form42.Close()
        Form43.Close()
    End Sub

    ''' <summary>
    ''' Closes Form44 and shows it again.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        Form44.Close()
        Form44.Show()
    End Sub

    ''' <summary>
    ''' Closes Form45 and shows it again.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Form45.Close()
        Form45.Show()
    End Sub

End Class
