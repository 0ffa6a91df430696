' Builds a printable worksheet image of thirty problems and shows it in PictureBox1, from where it
' can be printed on one page or copied to the clipboard. On load, the form reads settings and
' problem strings from Form95, picks a bold or regular font set and a heading, and lays the
' problems out in two columns of fifteen on the page bitmap img by calling gyou2 once per problem.
' gyou2 and its twin gyou23 are a small markup renderer: they walk a string one character at a
' time and turn marker characters into superscripts, stretched brackets, radicals, arcs and
' stacked fractions. They also wrap to a new line when a cell or pixel budget runs out. fonttype1
' to fonttype3 must be set, as Load does first, before either renderer runs, and both draw through
' the form-level Graphics objects g and g3.
Imports System.Drawing.Printing

Public Class Form96
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Page bitmap that Load fills and assigns to PictureBox1, so it is the image that is
    ''' displayed, printed and copied; g draws on it for gyou2 and gkakko, and later drawing through
    ''' g changes the displayed image too.
    ''' </summary>
    Dim img As New Bitmap(1300, 1935)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300x600 target drawn through g3 by gyou23 and kakko, kept apart from the page bitmap
    ''' img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fonts are created once for the form's lifetime; Load copies three of them into fonttype1-3
    ''' depending on RadioButton1, and fntc is the brace font used by kakko and gkakko.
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
    ''' pen1b draws every fraction bar, radical overline and arc in the renderers, and the column
    ''' divider in Load.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1) '小項目
    Dim npen As New Pen(Color.Black, 1) '罫線
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random

    ''' <summary>
    ''' Each array has slots 0 to 100 (mondai 0 to 120); Load copies only slots 1 to 100 from
    ''' Form95, so slot 0 stays Nothing and problems are read from slot 1 upward.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monnum As Integer

    ''' <summary>
    ''' fonttype1 is the main text font, fonttype2 the small font for superscript digits, fonttype3
    ''' the italic font for Latin letters; they are Nothing until Load assigns them, and
    ''' gyou2/gyou23 pass them straight to DrawString.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Public za(100) As String
    ''' <summary>
    ''' Byte count of the string in Shift_JIS, used by the renderers to tell narrow from wide
    ''' characters: a single character whose byte count equals its length (1) is half-width, e.g.
    ''' "a" gives 1, while "問" gives 2 and is treated as full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter; e.g.
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". stTarget must not be Nothing
    ''' and iLength must not be negative for Substring to succeed.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter; e.g.
    ''' sLeft("abcde", 2) gives "ab". The same Nothing and negative-length preconditions as sRight
    ''' apply.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Prints the page image: the print dialog chooses the printer, the page setup dialog then
    ''' edits margins on the same PrintDocument, and pd_PrintPage does the drawing once Print
    ''' starts.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        '印刷するときに発生するイベント
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログを作成
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        Dim dlg2 As New PageSetupDialog()
        dlg2.Document = pd

        '余白の内容
        dlg2.PageSettings.Margins.Top = 150
        dlg2.PageSettings.Margins.Bottom = 150
        dlg2.PageSettings.Margins.Right = 150
        dlg2.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If dlg.ShowDialog = DialogResult.OK Then
            If dlg2.ShowDialog = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole PictureBox1 image stretched into the margin rectangle, so its proportions
    ''' follow the margin box rather than the 1300x1935 bitmap; HasMorePages False ends the job
    ''' after this single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷範囲
        Dim r As Rectangle = e.MarginBounds
        '取得したビットマップを印刷
        e.Graphics.DrawImage(PictureBox1.Image, r)
        '１ページで印刷終了の場合
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" brace onto g3 stretched to a chosen height: the glyph is rendered on a white
    ''' 30x60 scratch bitmap and then drawn into a 30-wide by bai-high box, so bai 120 doubles its
    ''' height. The -10 and -13 offsets move the glyph's blank margin away from the target point.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim ima As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(ima)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(ima, xx - 10, yy - 13, 30, bai)
        ' The scratch bitmap and its Graphics are created and released on every call, so nothing
        ' persists between braces.
        kg.Dispose() : ima.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but onto the page Graphics g instead of g3.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim ima As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(ima)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(ima, xx - 10, yy - 13, 30, bai)
        kg.Dispose() : ima.Dispose()
    End Sub
    ''' <summary>
    ''' Renders one marked-up string onto the page bitmap from (xx, yy). kk1 is the pixel offset
    ''' along the current line and kk2 the count of character cells, where half-width characters
    ''' count 1 and full-width ones 2; su sets the wrap budget. Each pass handles the first
    ''' character of st, or a whole delimited group, and then removes it.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kk1, kk2, zz1, zz2, kikaeri As Integer
        Dim su1 As Integer
        Dim st1, st2 As String
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        Dim aru As Boolean = False
        Dim sitacnt As Integer

        Dim bb As Boolean
        Dim xx1, yy1 As Integer
        Dim slx As Integer
        Dim klx As Integer = 0
        Dim xx2 As Integer = 0


        ' Lines are 40 px apart when wrapping. yy is moved down 12 px because numerators and
        ' raised superscripts are drawn at yy - 12, which then lands back on the caller's y.
        kikaeri = 40
        yy = 12 + yy
        kk1 = 0
        kk2 = 0
        ' The loop count is fixed from st's length at entry, while st shrinks by one character per
        ' pass; groups that consume several characters pad st with spaces so later Remove calls
        ' never run past its end. The padding spaces are drawn as blanks after the real text.
        For k As Integer = 1 To st.Length
            ' Þ and Ý switch aru on and off without drawing anything; aru makes plain denominator
            ' characters in later fractions sit 4 px lower.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                aru = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                aru = False
            ElseIf (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, k) < "{") Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + kk1, yy - 6 + 2)

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    kk1 = kk1 + 22
                Else
                    kk1 = kk1 + 15
                End If

                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + kk1 + 5, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + kk1 + 3, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 5 + 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + kk1 + 5, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + kk1 + 3, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 5 + 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Dropping the opening marker and appending three spaces keeps st long enough for
                ' the remaining loop passes.
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("&")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next



                ' After this, st starts at the closing "&", which the Remove at the end of the
                ' pass deletes; the body.Length + 2 spaces make up for characters eaten without
                ' their own pass.
                st = st.Remove(0, zz2) + st2


                g.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                g.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3 + 19, yy)
                kk1 = kk1 + st1.Length * 16 + 24
                kk2 = kk2 + st1.Length + 1
                ' The overline covers the body only: for body "12", kk1 grows by 2*16 + 24 = 56
                ' and the line spans the last 32 px, just after the √.
                g.DrawLine(pen1b, xx + kk1 - st1.Length * 16, yy + 1, xx + kk1, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("@")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, zz2) + st2
                g.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + st1.Length * 16
                kk2 = kk2 + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                '数学の表示
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("¢")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, zz2) + st2
                g.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + st1.Length * 16
                kk2 = kk2 + st1.Length
                '円弧
                g.DrawArc(pen1b, xx + kk1 - st1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' The ± sign is built from a "+" drawn 2 px up and a "-" 8 px down in the same
                ' cell, advancing 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + kk1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + kk1 + 3, yy + 8)
                kk1 = kk1 + 17
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' "^" gives a superscript 2 at the text's top edge, while Ò and Ó draw 2 and 3 a
                ' further 12 px higher.
                g.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 3, yy - 12)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kk1 + 3, yy - 12)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¶" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' A √ sign is drawn 1.8 times taller than its scratch bitmap, bb is raised and xx2
                ' records where its overline must start; the next "#" fraction draws that overline
                ' across itself and clears bb.
                g5.DrawString("√", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + kk1 + 5, yy - 12, 50, 180)
                g.FillRectangle(Brushes.White, xx + kk1 + 17, yy - 12, 8, 12)
                kk1 = kk1 + 13
                kk2 = kk2 + 1
                bb = True
                xx2 = xx + kk1 + 3
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                '分数のとき

                st = st.Remove(0, 1) + "  "
                ' Fraction group "#numerator/denominator#": st1 is the text up to "/", st2 the
                ' text up to the closing "#". Both delimiters must be present, or IndexOf gives -1
                ' and Left throws.
                zz2 = st.IndexOf("/")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                ' The long padding after each cut keeps st longer than the passes still to come,
                ' and the second cut leaves st on the closing "#" for the end-of-pass Remove.
                st = st.Remove(0, zz2 + 1) + "                   　  "
                zz2 = st.IndexOf("#")
                st2 = Microsoft.VisualBasic.Left(st, zz2)
                st = st.Remove(0, zz2) + "                    　 "

                ' A 2 px gap separates the fraction from what precedes it.
                kk1 = kk1 + 2
                '分子
                If st1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + kk1, yy)
                    kk1 = kk1 + 15
                    kk2 = kk2 + 1
                ElseIf st2 = "1" Then
                    g.DrawString(st1, fonttype1, Brushes.Black, xx + kk1, yy)
                    kk1 = kk1 + st1.Length * 15
                    kk2 = kk2 + st1.ToString.Length
                ElseIf st1.ToString.Length < st2.ToString.Length Then
                    '分子の方が短いとき
                    su1 = (st2.ToString.Length - st1.ToString.Length) * 7
                    zz1 = xx + kk1 + 5
                    sitacnt = 0
                    yy1 = 0
                    zz2 = 0
                    klx = 0
                    slx = 0
                    xx1 = 0
                    ' Numerator characters are drawn raised to yy - 12, with zz1 as the running x;
                    ' √ takes 17 px, "^" 10 px and other characters 14 px. yy1, xx1 and slx record
                    ' where the radical begins and how many characters follow it.
                    For j As Integer = 0 To st1.Length - 1
                        '√
                        If st1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, zz1 + su1, yy - 12)
                            yy1 = zz1 + 15 + 5
                            zz1 = zz1 + 15 + 2
                            sitacnt = 6
                            klx = 2
                            xx1 = zz1
                            slx = st1.Length - st1.IndexOf("√")
                        ElseIf st1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, zz1 + su1, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, zz1 + su1, yy - 4)
                            zz1 = zz1 + 14
                        ElseIf st1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, zz1 + su1 + 4, yy - 12)
                            zz1 = zz1 + 10
                        ElseIf st1.Substring(j, 1) >= "a" And st1.Substring(j, 1) <= "z" Then
                            g.DrawString(st1.Substring(j, 1), fonttype3, Brushes.Black, zz1 + su1, yy - 12 - 5 + 2)
                            zz1 = zz1 + 14
                        Else
                            g.DrawString(st1.Substring(j, 1), fonttype1, Brushes.Black, zz1 + su1, yy - 12)
                            zz1 = zz1 + 14
                        End If
                        ' Once a √ has been seen, sitacnt is 6, and each later + or - stores in
                        ' zz2 a point just inside that sign, so zz2 ends at the last such sign.
                        If sitacnt = 6 Then
                            If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                zz2 = zz1 + 5 - 14
                            End If
                        End If
                    Next
                    ' Here the bar is drawn whenever the numerator holds a √.
                    If st1.IndexOf("√") >= 0 Then
                        ' The bar starts at the stored radical position and runs 15 px per
                        ' character from the √ to the numerator's end, less 7.
                        g.DrawLine(pen1b, xx1 + su1, yy - 11, xx1 + su1 + 15 * slx - 7, yy - 11)
                    End If
                    ' Denominator characters sit 23 px below the numerator at 15 px per character,
                    ' with letters in the italic font.
                    For j As Integer = 0 To st2.Length - 1
                        If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                            g.DrawString(st2.Substring(j, 1), fonttype3, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12 + 2)

                        ElseIf st2.Substring(j, 1) = "ß" Then
                            ' ß and á draw a √ in the denominator with an overline 10 or 25 px
                            ' long, and set aru so following denominator characters drop 4 px.
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 8)
                            aru = True
                            g.DrawLine(pen1b, xx + kk1 + 15 + 15 * (j + 1), 25 + yy - 9, xx + kk1 + 15 + 15 * (j + 1) + 10, 25 + yy - 9)

                        ElseIf st2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 8)
                            aru = True
                            g.DrawLine(pen1b, xx + kk1 + 15 + 15 * (j + 1), 25 + yy - 9, xx + kk1 + 15 + 15 * (j + 1) + 25, 25 + yy - 9)

                        Else
                            ' Plain denominator characters drop 4 px once aru is set by an earlier
                            ' marker; aru is not reset here, so the shift carries into later
                            ' fractions of the same call.
                            If aru = False Then
                                g.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12)
                                g.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Bar and advance follow the denominator: for "12", su1 = 2*13 + 5 = 31, the
                    ' bar runs from +5 to +44, kk1 grows by 43 and kk2 by 3.
                    su1 = st2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + kk1 + 5, 25 + yy - 12, xx + kk1 + su1 + 13, 25 + yy - 12)
                    kk1 = kk1 + su1 + 7 + 5
                    kk2 = kk2 + st2.ToString.Length + 1
                Else
                    '分子の方が長いとき
                    su1 = (st1.ToString.Length - st2.ToString.Length) * 7
                    zz1 = xx + kk1 + 5
                    sitacnt = 0
                    yy1 = 0
                    zz2 = 0
                    klx = 0
                    slx = 0
                    xx1 = 0
                    For j As Integer = 0 To st1.Length - 1
                        '√
                        If st1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, zz1, yy - 12)
                            yy1 = zz1 + 15 + 5
                            zz1 = zz1 + 15 + 2
                            sitacnt = 6
                            klx = 2
                        ElseIf st1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, zz1, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, zz1, yy - 4)
                            zz1 = zz1 + 14
                        ElseIf st1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, zz1 + 4, yy - 12)
                            zz1 = zz1 + 10
                        ElseIf st1.Substring(j, 1) >= "a" And st1.Substring(j, 1) <= "z" Then
                            g.DrawString(st1.Substring(j, 1), fonttype3, Brushes.Black, zz1, yy - 12 - 5 + 2)
                            zz1 = zz1 + 14
                        Else
                            g.DrawString(st1.Substring(j, 1), fonttype1, Brushes.Black, zz1, yy - 12)
                            zz1 = zz1 + 14
                        End If
                        If sitacnt = 6 Then
                            If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                zz2 = zz1 + 5 - 14
                            End If
                        End If
                    Next
                    ' The radical's overline runs from yy1 to the numerator end, or stops at the
                    ' last + or - recorded in zz2 when one follows the √, so the bar does not
                    ' cover that term.
                    If sitacnt = 6 Then
                        xx1 = zz1 + 5
                        If xx1 > zz2 And zz2 > 0 Then
                            g.DrawLine(pen1b, yy1, yy - 11, zz2, yy - 11)
                        Else
                            g.DrawLine(pen1b, yy1, yy - 11, xx1, yy - 11)
                        End If
                    End If
                    ' Denominator characters include su1 for centring and klx, 2 px more when the
                    ' numerator held a √.
                    For j As Integer = 0 To st2.Length - 1
                        If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                            g.DrawString(st2.Substring(j, 1), fonttype3, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf st2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 12 + 2)
                        ElseIf st2.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 8)
                            aru = True
                            g.DrawLine(pen1b, xx + kk1 + 15 + su1 + klx + 15 * (j + 1), 25 + yy - 9, xx + kk1 + 15 + su1 + klx + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf st2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 8)
                            aru = True
                            g.DrawLine(pen1b, xx + kk1 + 15 + su1 + klx + 15 * (j + 1), 25 + yy - 9, xx + kk1 + 15 + su1 + klx + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If aru = False Then
                                g.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Bar width follows the numerator: for "12" over "3", su1 = 2*14 + 5 = 33, the
                    ' bar runs from +5 to +40 and kk1 grows by 40; a radical adds sitacnt, 6 px,
                    ' to both.
                    su1 = st1.ToString.Length * 14 + 5

                    g.DrawLine(pen1b, xx + kk1 + 5, 25 + yy - 12, xx + kk1 + su1 + 7 + sitacnt, 25 + yy - 12)
                    kk1 = kk1 + su1 + 7 + 5 + sitacnt - 5
                    kk2 = kk2 + st1.ToString.Length + 1
                End If
                ' A √ placed by the ¶ marker before this fraction gets its overline now, from xx2
                ' to the fraction's end, and bb is cleared so it is drawn only once.
                If bb Then
                    g.DrawLine(pen1b, xx2, yy - 12, kk1 + xx, yy - 12)
                    bb = False
                End If


            Else
                ' Any other character is drawn in the main font; a half-width character advances
                ' 14 px and one cell, a full-width one 28 px and two cells.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + kk1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    kk1 = kk1 + 14
                    kk2 = kk2 + 1
                Else
                    ' The degree sign also takes the wide branch by byte count but advances only
                    ' 12 px, while still counting two cells.
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        kk1 = kk1 + 12
                    Else
                        kk1 = kk1 + 28
                    End If
                    kk2 = kk2 + 2
                End If
            End If

            ' A line wraps once kk2 reaches 2*su cells or kk1 passes 27*su px. With su 35, a run
            ' of full-width characters wraps after 34 of them (kk1 952 > 945) before kk2 reaches
            ' 70.
            If kk2 >= su * 2 Or kk1 > 27 * su Then
                ' If the next character is a full-width period or comma, an ASCII comma or a
                ' half-width period, it is drawn at the end of this line instead of starting the
                ' next one. Appending a space and removing the current character leaves st on that
                ' punctuation, which the Remove at the end of the pass then consumes.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kk1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kk2 = 0
                yy = yy + kikaeri
                kk1 = 0
            End If
            ' Drops the character just handled; for groups this is their closing marker.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap for brackets and radicals lives only for this call.
        g5.Dispose() : img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same renderer as gyou2 but drawing onto g3. It has no Þ/Ý or ¶ markers and no superscript or
    ''' √ markers in denominators, and it draws no radical bar in a numerator shorter than its
    ''' denominator.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kk1, kk2, zz1, zz2, kikaeri As Integer
        Dim su1 As Integer
        Dim st1, st2 As String
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        Dim sitacnt As Integer
        Dim xx1, yy1 As Integer
        Dim klx As Integer = 0

        kikaeri = 40
        yy = 12 + yy
        kk1 = 0
        kk2 = 0
        For k As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, k) < "{" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + kk1, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    kk1 = kk1 + 22
                Else
                    kk1 = kk1 + 15
                End If
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + kk1 + 5, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + kk1 + 3, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 5 + 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + kk1 + 5, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + kk1 + 3, yy - 12, 50, 200)
                kk1 = kk1 + 14 - 5 + 3
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("&")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, zz2) + st2
                g3.DrawString("√", fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3 + 19, yy)
                kk1 = kk1 + st1.Length * 16 + 24
                kk2 = kk2 + st1.Length + 1
                g3.DrawLine(pen1b, xx + kk1 - st1.Length * 16, yy + 1, xx + kk1, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("@")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, zz2) + st2
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + st1.Length * 16
                kk2 = kk2 + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                zz2 = st.IndexOf("¢")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st2 = ""
                For k3 As Integer = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, zz2) + st2
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + st1.Length * 16
                kk2 = kk2 + st1.Length
                g3.DrawArc(pen1b, xx + kk1 - st1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + kk1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + kk1 + 3, yy + 8)
                kk1 = kk1 + 17
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 3, yy)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kk1 + 3, yy - 12)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kk1 + 3, yy - 12)
                kk1 = kk1 + 12
                kk2 = kk2 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                '分数のとき

                st = st.Remove(0, 1) + "  "
                zz2 = st.IndexOf("/")
                st1 = Microsoft.VisualBasic.Left(st, zz2)
                st = st.Remove(0, zz2 + 1) + "                   　  "
                zz2 = st.IndexOf("#")
                st2 = Microsoft.VisualBasic.Left(st, zz2)
                st = st.Remove(0, zz2) + "                    　 "

                ' The fraction layout, widths and advances match gyou2, so a string measures the
                ' same on either target.
                kk1 = kk1 + 2
                '分子
                If st1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + kk1, yy)
                    kk1 = kk1 + 15
                    kk2 = kk2 + 1
                ElseIf st2 = "1" Then
                    g3.DrawString(st1, fonttype1, Brushes.Black, xx + kk1, yy)
                    kk1 = kk1 + st1.Length * 15
                    kk2 = kk2 + st1.ToString.Length
                ElseIf st1.ToString.Length < st2.ToString.Length Then
                    '分子の方が短いとき
                    su1 = (st2.ToString.Length - st1.ToString.Length) * 7
                    zz1 = xx + kk1 + 5
                    sitacnt = 0
                    yy1 = 0
                    zz2 = 0
                    klx = 0
                    xx1 = 0
                    For j As Integer = 0 To st1.Length - 1
                        '√
                        If st1.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, zz1 + su1, yy - 12)
                            yy1 = zz1 + 15 + 5
                            zz1 = zz1 + 15 + 2
                            sitacnt = 6
                            klx = 2
                        ElseIf st1.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, zz1 + su1, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, zz1 + su1, yy - 4)
                            zz1 = zz1 + 14
                        ElseIf st1.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, zz1 + su1 + 4, yy - 12)
                            zz1 = zz1 + 10
                        ElseIf st1.Substring(j, 1) >= "a" And st1.Substring(j, 1) <= "z" Then
                            g3.DrawString(st1.Substring(j, 1), fonttype3, Brushes.Black, zz1 + su1, yy - 12 - 5 + 2)
                            zz1 = zz1 + 14
                        Else
                            g3.DrawString(st1.Substring(j, 1), fonttype1, Brushes.Black, zz1 + su1, yy - 12)
                            zz1 = zz1 + 14
                        End If
                        If sitacnt = 6 Then
                            If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                zz2 = zz1 + 5 - 14
                            End If
                        End If
                    Next

                    ' Denominators here hold only letters, drawn in italics, and plain characters;
                    ' a "^" or √ marker in a denominator is drawn as its raw character.
                    For j As Integer = 0 To st2.Length - 1
                        If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                            g3.DrawString(st2.Substring(j, 1), fonttype3, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + 15 * j, 23 + yy - 12)
                        End If
                    Next
                    su1 = st2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + kk1 + 5, 25 + yy - 12, xx + kk1 + su1 + 13, 25 + yy - 12)
                    kk1 = kk1 + su1 + 7 + 5
                    kk2 = kk2 + st2.ToString.Length + 1
                Else
                    '分子の方が長いとき
                    su1 = (st1.ToString.Length - st2.ToString.Length) * 7
                    zz1 = xx + kk1 + 5
                    sitacnt = 0
                    yy1 = 0
                    zz2 = 0
                    klx = 0
                    xx1 = 0
                    For j As Integer = 0 To st1.Length - 1
                        '√
                        If st1.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, zz1, yy - 12)
                            yy1 = zz1 + 15 + 5
                            zz1 = zz1 + 15 + 2
                            sitacnt = 6
                            klx = 2
                        ElseIf st1.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, zz1, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, zz1, yy - 4)
                            zz1 = zz1 + 14
                        ElseIf st1.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, zz1 + 4, yy - 12)
                            zz1 = zz1 + 10
                        ElseIf st1.Substring(j, 1) >= "a" And st1.Substring(j, 1) <= "z" Then
                            g3.DrawString(st1.Substring(j, 1), fonttype3, Brushes.Black, zz1, yy - 12 - 5 + 2)
                            zz1 = zz1 + 14
                        Else
                            g3.DrawString(st1.Substring(j, 1), fonttype1, Brushes.Black, zz1, yy - 12)
                            zz1 = zz1 + 14
                        End If
                        If sitacnt = 6 Then
                            If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                zz2 = zz1 + 5 - 14
                            End If
                        End If
                    Next
                    ' As in gyou2, the numerator's radical bar stops at the last + or - after the
                    ' √ when zz2 holds one.
                    If sitacnt = 6 Then
                        xx1 = zz1 + 5
                        If xx1 > zz2 And zz2 > 0 Then
                            g3.DrawLine(pen1b, yy1, yy - 11, zz2, yy - 11)
                        Else
                            g3.DrawLine(pen1b, yy1, yy - 11, xx1, yy - 11)
                        End If
                    End If
                    For j As Integer = 0 To st2.Length - 1
                        If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                            g3.DrawString(st2.Substring(j, 1), fonttype3, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st2.Substring(j, 1), fonttype1, Brushes.Black, xx + kk1 + 5 + su1 + klx + 15 * j, 23 + yy - 12)
                        End If
                    Next
                    su1 = st1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + kk1 + 5, 25 + yy - 12, xx + kk1 + su1 + 7 + sitacnt, 25 + yy - 12)
                    kk1 = kk1 + su1 + 7 + 5 + sitacnt - 5
                    kk2 = kk2 + st1.ToString.Length + 1
                End If

            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + kk1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    kk1 = kk1 + 14
                    kk2 = kk2 + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        kk1 = kk1 + 12
                    Else
                        kk1 = kk1 + 28
                    End If
                    kk2 = kk2 + 2
                End If
            End If
            If kk2 >= su * 2 Or kk1 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kk1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kk2 = 0
                yy = yy + kikaeri
                kk1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g5.Dispose() : img5.Dispose()
    End Sub


    ''' <summary>
    ''' Asks whether to copy, and on Yes puts the displayed image on the clipboard; passing True
    ''' keeps the data there after the application exits. The confirmation appears on Yes even when
    ''' no image is set.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        Select Case result
            Case DialogResult.Yes
                With PictureBox1
                    If .Image IsNot Nothing Then
                        Clipboard.SetDataObject(.Image, True)
                    End If
                End With
                MessageBox.Show("クリックボードにコピーしました。")
        End Select


    End Sub

    ''' <summary>
    ''' Prepares the page: decides the heading from Form95's thirty combo boxes, picks fonts, copies
    ''' problem strings and renders everything onto img before showing it.
    ''' </summary>
    Private Sub Form96_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ff As Boolean
        Dim ff1(7) As String

        ff = False
        Dim hh As Integer = 0
        ' The seven codes that mark a combo box selection; each box can match at most one of them,
        ' so hh ends as the number of boxes, 0 to 30, holding any of them.
        ff1 = {"I1", "I2", "I3", "I4", "I5", "I6", "I7"}
        ' Each of the thirty blocks below tests one combo box in turn, from ComboBox1 through
        ' ComboBox30, against all seven codes; ff records whether any matched.
        For i = 0 To 6
            If Form95.ComboBox1.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox2.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox3.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox4.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox5.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox6.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox7.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox8.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox9.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox10.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox11.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox12.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox13.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox14.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox15.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox16.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox17.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next

        For i = 0 To 6
            If Form95.ComboBox18.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox19.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next

        For i = 0 To 6
            If Form95.ComboBox20.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox21.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox22.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox23.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox24.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox25.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox26.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next

        For i = 0 To 6
            If Form95.ComboBox27.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox28.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox29.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        For i = 0 To 6
            If Form95.ComboBox30.Text = ff1(i) Then
                ff = True
                hh = hh + 1
            End If
        Next
        ' RadioButton1 selects the bold set for body text, superscripts and letters; otherwise the
        ' regular set is used.
        If Form95.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
        End If
        ' Form95's arrays must have a slot 100, since indices 1 to 100 are read.
        For i = 1 To 100
            monkota(i) = Form95.monkota(i)
            monkotas(i) = Form95.monkotas(i)
            mondai(i) = Form95.mondai(i)
            za(i) = Form95.za(i)
        Next
        ' The page is cleared to white first because img is a form field and g draws onto it
        ' directly.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Dim moj, moj2 As String
        ' All thirty boxes holding a code gives the heading asking for proportion values, some of
        ' them gives the mixed heading asking for equation solutions or proportion values, and
        ' none gives the equation-only heading.
        If ff = True Then
            If hh = 30 Then
                moj = "　次の比例式の値を求めなさい。"
            Else
                moj = "　次の式で，方程式の時は解を，比例式の時は比例式の値を求めなさい。"
            End If
        Else
            moj = "　次の式の方程式の解を求めなさい。"
        End If
        moj2 = "問"
        ' The heading is drawn at the top-left with su 50, so it wraps only after 100 cells or
        ' 1350 px.
        gyou2(0, 0, moj2 + moj, 50)
        ' Problems 1 to 15 fill the left column and 16 to 30 the right, each row 121 px apart:
        ' problem 1 and problem 16 sit at y 81, problem 15 and problem 30 at y 1775.
        For i = 1 To 30
            If i <= 15 Then
                ' Two-digit labels start 14 px further left, one half-width character, so the text
                ' after "(10) " lines up with that after "(9) ".
                If i > 9 Then
                    gyou2(36, 121 * i - 40, "(" + i.ToString + ") " + mondai(i), 35)
                Else
                    gyou2(50, 121 * i - 40, "(" + i.ToString + ") " + mondai(i), 35)
                End If
            Else
                ' The right column starts at x 686, past the divider at 650; su 35 wraps a problem
                ' after 70 cells or 945 px.
                gyou2(686, 121 * (i - 15) - 40, "(" + i.ToString + ") " + mondai(i), 35)
            End If
        Next
        ' A vertical line at x 650 separates the columns, from y 50 to 1910.
        g.DrawLine(pen1b, 650, 50, 650, 1910)
        ' The PictureBox shows img itself, the bitmap that printing and clipboard copying then
        ' read through PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

End Class
