Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' What a user does on each screen, run through the program's own default instances and buttons.
''' </summary>
Public Class ScreenTests
    ''' <summary>
    ''' The text Kotaeru hands back for the error box shown when printing with nothing chosen: the
    ''' box's type name, its caption and its message, joined by colons.
    ''' </summary>
    Const Nasi As String = "MessageBoxForm:エラー:問題が選ばれていません。"
    Const Hi As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' The forms are copied into a list first, because closing a form changes
    ''' Application.OpenForms; the tests call this at both ends so each test begins with no forms
    ''' open.
    ''' </summary>
    Sub Tojiru()
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Sub Start_MenuIsTheMainForm_AndEachButtonOpensItsScreen()
        Dim app As New _1年文字計算印刷.My.MyApplication()
        ' OnCreateMainForm and MainForm are not public, so they are reached through reflection to
        ' check that the startup form is Form1.
        GetType(WindowsFormsApplicationBase).GetMethod("OnCreateMainForm", Hi).Invoke(app, Nothing)
        Assert.IsType(Of _1年文字計算印刷.Form1)(GetType(WindowsFormsApplicationBase).GetProperty("MainForm", Hi).GetValue(app))
        Tojiru()
        Dim menu = Forms.Form1
        menu.Show()
        Dim gamen = {"Form11", "Form21", "Form31", "Form41", "Form51", "Form61", "Form71", "Form81", "Form91", "Form14", "Form5"}
        ' Menu buttons 1 to 11 map in order onto the names in gamen, and each click must leave
        ' that screen visible.
        For k = 1 To 11
            CType(menu.Controls("Button" & k), Button).PerformClick()
            Assert.True(Hiraku(gamen(k - 1)), "Button" & k)
        Next
        ' All eight example screens must be open once the loop is done; the test does not check
        ' which click opened each one.
        For Each rei In {"Form24", "Form34", "Form44", "Form54", "Form64", "Form74", "Form84", "Form94"}
            Assert.True(Hiraku(rei), rei)
        Next
        Tojiru()
    End Sub

    <Fact>
    Sub Form41_SetButtonsMakeThirtyDistinctProblems_AndAnswersShow()
        Tojiru()
        Dim f = Forms.Form41
        f.Show()
        ' The seventh set button is Button11, so botan(k − 1) must leave monnum equal to k.
        Dim botan = {f.Button1, f.Button2, f.Button3, f.Button4, f.Button5, f.Button6, f.Button11}
        For k = 1 To 7
            botan(k - 1).PerformClick()
            Assert.Equal(k, f.monnum)
            ' mondai is read from index 1, and the thirty problems of a set must be filled and all
            ' different.
            Dim set30 = f.mondai.Skip(1).Take(30).ToList()
            Assert.DoesNotContain("", set30)
            Assert.Equal(30, set30.Distinct().Count())
            ' Ink must show in the problem area of PictureBox1, and after Button7 in the answer
            ' area of PictureBox3.
            Assert.True(Sumi(f.PictureBox1.Image, New Rectangle(50, 160, 550, 60)) > 0)
            f.Button7.PerformClick()
            Assert.True(Sumi(f.PictureBox3.Image, New Rectangle(0, 60, 195, 60)) > 0)
        Next
        Tojiru()
    End Sub

    <Fact>
    Sub Form41_PrintRun_OpensForm42AndForm43WithTheSet_OrTheErrorWithoutOne()
        Tojiru()
        Dim f = Forms.Form41
        f.Show()
        ' The one error box is answered with OK, and no sheet may open without a set.
        Assert.Equal({Nasi}, Kotaeru(Sub() f.Button8.PerformClick(), DialogResult.OK))
        Assert.False(Hiraku("Form42") Or Hiraku("Form43"))
        For Each botan In {f.Button2, f.Button11}
            botan.PerformClick()
            f.Button8.PerformClick()
            Dim mon = Forms.Form42, kota = Forms.Form43
            Assert.True(mon.Visible And kota.Visible)
            Assert.Equal(f.monnum, mon.monnum)
            ' The problems are compared over indexes 1 to 90, and the marks and answers over 1 to
            ' 60.
            For i = 1 To 90
                Assert.Equal(f.mondai(i), mon.mondai(i))
                Assert.Equal(f.mondai(i), kota.mondai(i))
            Next
            For i = 1 To 60
                Assert.Equal(f.za(i), mon.za(i))
                Assert.Equal(f.monkotas(i), kota.monkotas(i))
            Next
            ' the problem sheet holds problem rows but no answer lines below them
            Assert.True(Sumi(mon.PictureBox1.Image, New Rectangle(36, 81, 600, 40)) > 0)
            ' Set 7 is left out of the check that the band below the first problem row is blank.
            If f.monnum <> 7 Then Assert.Equal(0, Sumi(mon.PictureBox1.Image, New Rectangle(36, 131 + 12, 600, 25)))
        Next
        Tojiru()
    End Sub

    <Fact>
    Sub Sheet_PrintSendsOnePageToThePrinter_AndAClickOnTheImageCopiesIt()
        Tojiru()
        Dim f = Forms.Form41
        f.Show()
        f.Button1.PerformClick()
        f.Button8.PerformClick()
        Dim sheet = Forms.Form42
        ' The printer is expected to write a PDF file into the user's PDF folder; the files are
        ' counted before the print, then polled up to 120 times every half second, 60 seconds in
        ' all.
        Dim pdf = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim mae = If(IO.Directory.Exists(pdf), IO.Directory.GetFiles(pdf).Length, 0)
        ' The print shows two boxes in turn, and both are answered with OK.
        Dim mita = Kotaeru(Sub() sheet.Button1.PerformClick(), DialogResult.OK, DialogResult.OK)
        Assert.Equal(2, mita.Count)
        Dim atarasii As String = Nothing
        For n = 1 To 120
            If IO.Directory.Exists(pdf) AndAlso IO.Directory.GetFiles(pdf).Length > mae Then
                atarasii = IO.Directory.GetFiles(pdf).OrderBy(Function(p) IO.File.GetLastWriteTime(p)).Last()
                Exit For
            End If
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(atarasii)
        ' An extra second passes before the newest file is read whole.
        Threading.Thread.Sleep(1000)
        Dim naiyou = Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(atarasii))
        ' The regex counts page objects, and (?!s) skips the /Pages tree node, so a single match
        ' means a one-page file.
        Assert.Single(Text.RegularExpressions.Regex.Matches(naiyou, "/Type\s*/Page(?!s)").Cast(Of Object))

        ' OnMouseClick is not public, so a left click at (5, 5) is raised on PictureBox1 through
        ' reflection.
        Dim click = GetType(Control).GetMethod("OnMouseClick", Hi)
        Dim oshi = Sub() click.Invoke(sheet.PictureBox1, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        ' Yes leads to a second box that confirms the copy; the No run below must stop after the
        ' first box.
        Assert.Equal({"MessageBoxForm::クリックボードにコピーしますか？", "MessageBoxForm::クリックボードにコピーしました。"},
                     Kotaeru(oshi, DialogResult.Yes, DialogResult.OK))
        Assert.Single(Kotaeru(oshi, DialogResult.No))
        Tojiru()
    End Sub

    <Fact>
    Sub ExampleScreens_ShowOneExampleOfEachKind()
        Tojiru()
        Forms.Form41.Show()
        ' Form41's Button9 and the menu's Button10 between them must leave all nine example
        ' screens visible.
        Forms.Form41.Button9.PerformClick()
        Forms.Form1.Show()
        Forms.Form1.Button10.PerformClick()
        For Each rei As _1年文字計算印刷.Form14 In {Forms.Form14, Forms.Form24, Forms.Form34, Forms.Form44, Forms.Form54, Forms.Form64, Forms.Form74, Forms.Form84, Forms.Form94}
            Assert.True(rei.Visible)
            For k = 1 To 7
                ' Rows are 90 pixels apart from y = 20: row 1 spans 20 to 70 and row 7 spans 560
                ' to 610.
                Assert.True(Sumi(rei.PictureBox1.Image, New Rectangle(0, 90 * k - 70, 600, 50)) > 0, rei.Name & " row " & k)
            Next
        Next
        Tojiru()
    End Sub

    <Fact>
    Sub Form41_SelectionPrint_Form45ToForm46AndForm47()
        Tojiru()
        Forms.Form41.Show()
        Forms.Form41.Button10.PerformClick()
        Dim sen = Forms.Form45
        Assert.True(sen.Visible)
        ' The list starts with an empty entry, then D1 to D7.
        Assert.Equal({"", "D1", "D2", "D3", "D4", "D5", "D6", "D7"}, sen.ComboBox30.Items.Cast(Of String))
        Assert.Equal({Nasi}, Kotaeru(Sub() sen.Button1.PerformClick(), DialogResult.OK))
        Assert.False(Hiraku("Form46") Or Hiraku("Form47"))
        sen.ComboBox1.SelectedItem = "D5"
        sen.ComboBox16.SelectedItem = "D7"
        sen.RadioButton2.Checked = True
        sen.Button1.PerformClick()
        Dim mon = Forms.Form46, kota = Forms.Form47
        Assert.True(mon.Visible And kota.Visible)
        Tadasii("D5", sen.mondai(1), sen.monkotas(1))
        ' the D7 slot holds the pair where Form41.mon7 puts it
        Assert.Equal(sen.mondai(46) & sen.mondai(76), sen.mondai(16))
        ' The D7 pair is answered twice, as a sum in slot 16 and a difference in slot 46.
        Assert.Equal({"+)", "-)"}, {sen.za(16), sen.za(46)})
        Dim ue = sen.mondai(46).Replace(" ", ""), sita = sen.mondai(76).Replace(" ", "")
        ' Spaces are removed and the lower expression is bracketed, so Siki reads the sign in
        ' front against the whole of it.
        Tadasii("D7", ue & "+(" & sita & ")", sen.monkotas(16))
        Tadasii("D7", ue & "-(" & sita & ")", sen.monkotas(46))
        Assert.Equal(sen.monkotas(16).Replace(" ", ""), sen.monkota(16).Replace(" ", ""))
        ' Slot 2 was left empty, so its problem and both of its marks are blank.
        Assert.Equal("", sen.mondai(2) & sen.za(2) & sen.za(32))
        For i = 1 To 100
            Assert.Equal(sen.mondai(i), mon.mondai(i))
            Assert.Equal(sen.za(i), kota.za(i))
            Assert.Equal(sen.monkotas(i), kota.monkotas(i))
        Next
        ' x = 686 is the right column, where slot 16's problem is expected to show ink.
        Assert.True(Sumi(mon.PictureBox1.Image, New Rectangle(686, 81, 600, 60)) > 0)
        Tojiru()
    End Sub

    <Fact>
    Sub TopicScreens_EveryKindMakesFiveDistinctProblems_AndAnswers()
        Tojiru()
        Dim menu = Forms.Form1
        menu.Show()
        Dim botan = {menu.Button1, menu.Button2, menu.Button3, menu.Button5, menu.Button6, menu.Button7, menu.Button8, menu.Button9}
        Dim moji = "AACEFGHI"
        For n = 0 To 7
            botan(n).PerformClick()
            Dim g = Application.OpenForms.Cast(Of Form).OfType(Of _1年文字計算印刷.Form11).Last()
            Assert.Equal(moji(n).ToString, g.moji)
            Assert.Equal({Nasi}, Kotaeru(Sub() g.Button8.PerformClick(), DialogResult.OK))
            For k = 1 To 7
                Dim b = CType(g.Controls("Button" & k), Button)
                Assert.EndsWith(moji(n) & k, b.Text)
                b.PerformClick()
                Assert.Equal(5, g.mondai.Skip(1).Distinct().Count())
                For i = 1 To 5
                    Tadasii(moji(n) & k, g.mondai(i), g.monkotas(i))
                Next
                g.Button8.PerformClick()
                Assert.True(Sumi(g.PictureBox3.Image, New Rectangle(0, 460, 195, 40)) > 0)
            Next
        Next
        Tojiru()
    End Sub

    ''' <summary>
    ''' The right end of the ink in a sheet's heading line.
    ''' </summary>
    Function Midasi(sheet As Form, Optional r As Rectangle = Nothing) As Integer
        Dim pb = CType(sheet.Controls("PictureBox1"), PictureBox)
        ' bai is the image width over the 1300-pixel layout; the heading band is scaled up by it
        ' and the right end scaled back, so a 2600-wide image measures 90 rows and halves the
        ' result.
        Dim bai = pb.Image.Width / 1300
        Return Migihasi(pb.Image, New Rectangle(0, 0, CInt(1300 * bai), CInt(45 * bai))) / bai
    End Function

    <Fact>
    Sub Form91_SelectionPrint_Form95ToForm96AndForm97_HeadingFollowsTheICodes()
        Tojiru()
        Dim f = Forms.Form91
        f.Show()
        f.Button9.PerformClick()
        Dim sen = Forms.Form95
        Assert.Equal(36, sen.ComboBox1.Items.Count)
        Dim haba As New List(Of Integer)
        For Each erabi In {"I", "EI", "FG"}
            For k = 1 To 30
                ' Codes cycle through erabi's letters while the kind runs 2, 3, … 7, 1: with "EI",
                ' box 1 gets E2, box 2 gets I3 and box 3 gets E4.
                CType(sen.Controls("ComboBox" & k), ComboBox).SelectedItem = erabi((k - 1) Mod erabi.Length) & (k Mod 7 + 1)
            Next
            sen.Button1.PerformClick()
            Dim mon = Forms.Form96, kota = Forms.Form97
            Assert.True(mon.Visible And kota.Visible)
            For i = 1 To 30
                Assert.Equal(sen.mondai(i), mon.mondai(i))
                Assert.Equal(sen.monkotas(i), kota.monkotas(i))
                ' Each box's own text names the kind that its problem and answer are checked
                ' against.
                Tadasii(sen.Controls("ComboBox" & i).Text, mon.mondai(i), kota.monkotas(i))
            Next
            ' The headings of the problem sheet and the answer sheet must end within 20 pixels of
            ' each other.
            Assert.InRange(Math.Abs(Midasi(mon) - Midasi(kota)), 0, 20)
            haba.Add(Midasi(mon))
        Next
        ' 比例式 only < 方程式 only < the mixed line
        Assert.True(haba(0) < haba(2) And haba(2) < haba(1), String.Join(",", haba))
        Tojiru()
    End Sub

    <Fact>
    Sub Menu_SelectionPrint_Form5ToForm6AndForm7_SectionTwoHeading()
        Tojiru()
        Forms.Form1.Show()
        Forms.Form1.Button11.PerformClick()
        Dim sen = Forms.Form5
        ' Box 15 must hold 22 entries and box 16 must hold 36.
        Assert.Equal(22, sen.ComboBox15.Items.Count)
        Assert.Equal(36, sen.ComboBox16.Items.Count)
        Assert.Equal({Nasi}, Kotaeru(Sub() sen.Button1.PerformClick(), DialogResult.OK))
        Assert.False(Hiraku("Form6") Or Hiraku("Form7"))
        Dim sumi2 As New List(Of Integer)
        ' Slots 1 and 2 keep A2 and C6 in both runs, so only slot 16's code changes between the
        ' two measurements.
        For Each code In {"H5", "I3"}
            sen.ComboBox1.SelectedItem = "A2"
            sen.ComboBox2.SelectedItem = "C6"
            sen.ComboBox16.SelectedItem = code
            sen.Button1.PerformClick()
            Dim mon = Forms.Form6, kota = Forms.Form7
            Assert.True(mon.Visible And kota.Visible)
            For i = 1 To 30
                Assert.Equal(sen.mondai(i), mon.mondai(i))
                Assert.Equal(sen.monkotas(i), kota.monkotas(i))
            Next
            Tadasii("A2", mon.mondai(1), kota.monkotas(1))
            Tadasii("C6", mon.mondai(2), kota.monkotas(2))
            Tadasii(code, mon.mondai(16), kota.monkotas(16))
            ' Ink is counted in the top 80 rows from x = 692, the right side of the heading.
            sumi2.Add(Sumi(mon.PictureBox1.Image, New Rectangle(692, 0, 608, 80)))
        Next
        ' the line with 比例式 is the longer one
        Assert.True(sumi2(1) > sumi2(0), String.Join(",", sumi2))
        Tojiru()
    End Sub

    ''' <summary>
    ''' Opens every sheet, each with a set: Form42/43, Form46/47, Form6/7 and Form96/97.
    ''' </summary>
    Sub SheetsHiraku()
        Tojiru()
        Forms.Form41.Show()
        ' The order matters: a set is chosen before Button8 opens Form42 and Form43, and Form45 is
        ' opened through Form41's Button10 before it is filled.
        Forms.Form41.Button3.PerformClick()
        Forms.Form41.Button8.PerformClick()
        Forms.Form41.Button10.PerformClick()
        Forms.Form45.ComboBox1.SelectedItem = "D1"
        Forms.Form45.Button1.PerformClick()
        Forms.Form5.Show()
        Forms.Form5.ComboBox1.SelectedItem = "A1"
        Forms.Form5.Button1.PerformClick()
        Forms.Form95.Show()
        Forms.Form95.ComboBox1.SelectedItem = "I1"
        Forms.Form95.Button1.PerformClick()
    End Sub

    <Fact>
    Sub EverySheet_PrintHandlerDrawsItsPageIntoTheMargins()
        SheetsHiraku()
        For Each sheet As Form In {Forms.Form42, Forms.Form43, Forms.Form46, Forms.Form47, Forms.Form6, Forms.Form7, Forms.Form96, Forms.Form97}
            Dim page As New Bitmap(850, 1100)
            Dim waku As New Rectangle(150, 150, 550, 800)
            ' The margin rectangle waku is inset 150 pixels from the left and top of an 850 × 1100
            ' page.
            Dim e As New Printing.PrintPageEventArgs(Graphics.FromImage(page), waku, New Rectangle(0, 0, 850, 1100), New Printing.PageSettings())
            ' HasMorePages starts as True, so the handler must clear it for a one-page sheet.
            e.HasMorePages = True
            sheet.GetType().GetMethod("pd_PrintPage", Hi).Invoke(sheet, {Nothing, e})
            Assert.False(e.HasMorePages, sheet.Name)
            Assert.True(Sumi(page, waku) > 0, sheet.Name)
            ' Ink over the whole page must equal ink inside waku, so nothing may be drawn outside
            ' the margins.
            Assert.Equal(Sumi(page, New Rectangle(0, 0, 850, 1100)), Sumi(page, waku))
        Next
        Tojiru()
    End Sub

    ''' <summary>
    ''' A sheet's own field (its print image img, or the g that draws on it).
    ''' </summary>
    Function Bamen(Of T)(sheet As Form, namae As String) As T
        ' Public and non-public instance fields both match, and the field's value is converted to
        ' T on return.
        Return sheet.GetType().GetField(namae, Hi Or BindingFlags.Public).GetValue(sheet)
    End Function

    <Fact>
    Sub EverySheetRenderer_DrawsItsMarksOverTheirOwnText()
        SheetsHiraku()
        For Each sheet As Object In {Forms.Form41, Forms.Form42, Forms.Form43, Forms.Form46, Forms.Form47, Forms.Form6, Forms.Form7, Forms.Form96, Forms.Form97}
            ' sheet is declared Object, so gyou2 and the fields are reached by late binding, and
            ' every sheet listed must have them.
            Dim img = Bamen(Of Bitmap)(sheet, "img")
            ' The drawing surface is cleared first, so the ink counted below comes only from the
            ' two gyou2 calls.
            Bamen(Of Graphics)(sheet, "g").Clear(Color.White)
            ' the arc of ¢12¢ sits over the 12 in the right column, not at the image's left edge
            sheet.gyou2(700, 100, "¢12¢", 35)
            ' The left 690 columns around the first call's height must stay blank.
            Assert.Equal(0, Sumi(img, New Rectangle(0, 90, 690, 60)))
            ' a numerator that starts with √ gets its overline too
            sheet.gyou2(700, 300, "#√2/345#", 35)
            ' At least 15 dark pixels must fall in the 15 × 3 strip at the top of the fraction.
            Assert.True(Sumi(img, New Rectangle(735, 300, 15, 3)) >= 15, sheet.Name)
        Next
        ' Form96's tall root blanks only the 8 x 12 notch beside it, not the text already drawn
        Forms.Form96.gyou2(900, 400, "12345", 35)
        Forms.Form96.gyou2(700, 300, "¶#2/3#", 35)
        ' The 12345 drawn first at (900, 400) must still show ink.
        Assert.True(Sumi(Bamen(Of Bitmap)(Forms.Form96, "img"), New Rectangle(900, 400, 100, 40)) > 0)
        Tojiru()
    End Sub

    <Fact>
    Sub AnswerSheets_WithMonnum10_DrawEachProblemAndAnswerOnOneLine()
        SheetsHiraku()
        For Each kota As Object In {Forms.Form7, Forms.Form47, Forms.Form97}
            ' monnum is set to 10 and OnLoad is raised through reflection, so each answer sheet
            ' draws again in that mode.
            kota.monnum = 10
            GetType(Form).GetMethod("OnLoad", Hi).Invoke(kota, {EventArgs.Empty})
            Dim img = Bamen(Of Bitmap)(kota, "img")
            ' The first problem row must hold ink, and the band below it must not.
            Assert.True(Sumi(img, New Rectangle(36, 81, 600, 40)) > 0, kota.Name)
            ' the first pass's answer line under problem 1 is gone
            Assert.Equal(0, Sumi(img, New Rectangle(36, 131, 600, 40)))
        Next
        Tojiru()
    End Sub
End Class
