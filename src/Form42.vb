''' <summary>
''' The problem sheet of Form41's set, opened beside Form43 (the answers) by Form41.Button8. It
''' lays out the set as Form43 does with every answer line left out, then prints it or copies it
''' to the clipboard as Form46 does.
''' </summary>
Public Class Form42
    Public mondai(121) As String
    Public za(100) As String
    Public monnum As Integer

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdlg As New PrintDialog
        pdlg.Document = pd
        Dim pdstp As New PageSetupDialog
        pdstp.Document = pd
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

    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        e.Graphics.DrawImage(PictureBox1.Image, e.MarginBounds)
        e.HasMorePages = False
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            If Not PictureBox1.Image Is Nothing Then
                Clipboard.SetDataObject(PictureBox1.Image, True)
            End If
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    Private Sub Form42_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Form41.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
        End If
        For i As Integer = 1 To 100
            mondai(i) = Form41.mondai(i)
            za(i) = Form41.za(i)
        Next
        monnum = Form41.monnum
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        gyou2(0, 0, Mid("１２３４５６７", monnum, 1) & "." & "　次の式を計算しなさい。", 30)
        For j As Integer = 1 To 30
            ' Problems 1 to 15 in the left column and 16 to 30 in the right one at x = 686, rows
            ' 121 px apart; labels (1) to (9) start one half-width cell further right.
            Dim x As Integer = 36
            If j > 15 Then x = 686
            Dim y As Integer = 121 * ((j - 1) Mod 15 + 1) - 40
            Dim lx As Integer = x
            If j <= 9 Then lx = 50
            If monnum = 7 Then
                ' Two blocks of the pair, 250 px apart, each under its rule with its za label.
                gyou2(lx, y, "(" & j.ToString & ") ", 25)
                For h As Integer = 0 To 250 Step 250
                    gyou2(x + 120 + h, y, mondai(j + 30), 25)
                    gyou2(x + 120 + h, y + 25, mondai(j + 60), 25)
                    g.DrawLine(pen1b, x + 84 + h, y + 65, x + 244 + h, y + 65)
                Next
                gyou2(x + 84, y + 25, za(j), 25)
                gyou2(x + 334, y + 25, za(j + 30), 25)
            Else
                gyou2(lx, y, "(" & j.ToString & ") " & mondai(j), 35)
            End If
        Next
        g.DrawLine(pen1b, 650, 50, 650, 1910)
        PictureBox1.Image = img
    End Sub
End Class
