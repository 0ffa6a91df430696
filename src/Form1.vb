''' <summary>
''' Main menu form that opens each practice form from its own button. Every handler calls Close and
''' then Show on a form's default instance, so a form that is already open is discarded and reopened
''' fresh. Button10 opens a whole set of forms at once.
''' </summary>
Public Class Form1

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '文-① 文字4つの加減算
        Form11.Close()
        Form11.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '文-② 文字4つの加減算（通し出題）
        Form21.Close()
        Form21.Show()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '文-③ 文字加減混合
        Form31.Close()
        Form31.Show()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '文-④ 括弧外し
        Form41.Close()
        Form41.Show()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '方程式① 移項のみ
        Form51.Close()
        Form51.Show()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        '方程式② 移項と化単
        Form61.Close()
        Form61.Show()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        '方程式③ 移項と化単  分数
        Form71.Close()
        Form71.Show()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        '方程式④ 係数0.1X±A=B X、A 分数
        Form81.Close()
        Form81.Show()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        '比例式
        Form91.Close()
        Form91.Show()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Pins the menu to the top-left corner of the screen each time it loads.
        Me.Top = 0
        Me.Left = 0

    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        '問題表示＋"Form24を開く_文字４つの問題・方程式も(通し出題)
        Form94.Close()
        Form94.Show()
        Form84.Close()
        Form84.Show()
        Form74.Close()
        Form74.Show()
        Form64.Close()
        Form64.Show()
        Form54.Close()
        Form54.Show()
        Form44.Close()
        Form44.Show()
        Form34.Close()
        Form34.Show()
        Form24.Close()
        Form24.Show()
        Form14.Close()
        Form14.Show()

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        ' Uses the same close-then-show reset as the other buttons.
        Form5.Close()
        Form5.Show()

    End Sub
End Class
