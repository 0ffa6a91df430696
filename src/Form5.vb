''' <summary>
''' 選択印刷 of the menu. Boxes 1 to 15 list the kinds of retu1 (A, C and D) and boxes 16 to 30
''' those of retu2 (E to I). Button1 makes one problem of the kind in each box into slot k and
''' shows the two sheets, Form6 (problems) and Form7 (answers), which read these arrays.
''' </summary>
Public Class Form5
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(121) As String
    Public za(100) As String
    Protected retu1 As String = "ACD"
    Protected retu2 As String = "EFGHI"

    Private Sub Form5_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = Me.GetType().Name
        For k = 1 To 30
            Dim cb As ComboBox = Controls("ComboBox" & k)
            Dim retu As String = retu1
            If k > 15 Then retu = retu2
            ' The first item, a blank, leaves the slot empty.
            cb.Items.Add("")
            For Each c As Char In retu
                For n = 1 To 7
                    cb.Items.Add(c & n)
                Next
            Next
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim kara As Boolean = True
        For k = 1 To 30
            If Controls("ComboBox" & k).Text <> "" Then kara = False
        Next
        If kara Then
            MessageBox.Show("問題が選ばれていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        For k = 1 To 30
            Dim code As String = Controls("ComboBox" & k).Text
            mondai(k) = "" : monkotas(k) = "" : za(k) = "" : za(k + 30) = ""
            If code = "" Then Continue For
            Dim f As Object = Tukuru(code)
            If code = "D7" Then
                ' The pair goes where Form41.mon7 puts it.
                mondai(k) = f.dai1 + f.dai2
                mondai(k + 30) = f.dai1
                mondai(k + 60) = f.dai2
                za(k) = f.zan1
                za(k + 30) = f.zan2
                monkotas(k) = f.kota1
                monkotas(k + 30) = f.kota2
                monkota(k) = f.kota11
                monkota(k + 30) = f.kota22
            Else
                mondai(k) = f.dai
                monkotas(k) = f.kota
            End If
        Next
        Hyouji()
    End Sub

    ''' <summary>
    ''' Closes and shows the two sheets, so they load this selection anew.
    ''' </summary>
    Protected Overridable Sub Hyouji()
        Form6.Close()
        Form6.Show()
        Form7.Close()
        Form7.Show()
    End Sub
End Class
