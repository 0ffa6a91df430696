Imports _1年文字計算印刷.Dispatcher

''' <summary>
''' Every kind, made many times through the dispatcher, against its problem.
''' </summary>
Public Class KindTests
    ''' <summary>
    ''' Makes each of kinds 1 to 7 of topic moji kaisuu times; bunsu and seisu are strings of kind
    ''' digits, so "123" asks kinds 1, 2 and 3 for a fraction or a whole answer.
    ''' </summary>
    Sub Kakunin(moji As String, kaisuu As Integer, Optional bunsu As String = "", Optional seisu As String = "")
        For k = 1 To 7
            Dim code = moji & k
            For n = 1 To kaisuu
                Dim f = Tukuru(code)
                Dim dai As String = f.dai, kota As String = f.kota
                ' The problem may hold only characters that Siki reads, plus = and the : of
                ' proportions.
                Assert.Matches("^[0-9a-bx-y()^#/.:=+-]+$", dai)
                Katati(code, kota)
                Dim x = Tadasii(code, dai, kota)
                ' Tadasii hands back Q(0) for topics A, C and D, so bunsu or seisu only test
                ' anything for equation and proportion topics.
                If bunsu.Contains(k.ToString) Then Assert.True(x.d > 1, code & " wants a fraction answer: " & dai & " " & kota)
                If seisu.Contains(k.ToString) Then Assert.True(x.d = 1, code & " wants a whole answer: " & dai & " " & kota)
                ' Every number in the problem, decimals included, must be at most 99.
                For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(dai, "[0-9.]+")
                    Assert.True(CDec(m.Value) <= 99, code & ": " & dai)
                Next
            Next
        Next
    End Sub

    <Fact>
    Sub ExpressionKinds_A_and_C_AnswerEqualsProblem()
        Kakunin("A", 300)
        Kakunin("C", 300)
    End Sub

    <Fact>
    Sub EquationKinds_E_F_G_H_AnswerSolvesTheEquation()
        Kakunin("E", 300, seisu:="1234567")
        Kakunin("F", 300, seisu:="1234567")
        Kakunin("G", 300, bunsu:="123", seisu:="4567")
        ' Kind 5 is taken out of seisu, so an H5 answer may be either whole or a fraction.
        Kakunin("H", 300, seisu:="1234567".Replace("5", ""))
    End Sub

    <Fact>
    Sub ProportionKinds_I_OuterProductEqualsInner()
        Kakunin("I", 300, bunsu:="7", seisu:="123456")
    End Sub

    <Fact>
    Sub TopicD_D1_to_D6_AnswersAgreeWithProblems()
        ' Only D1 to D6 are made here, and only their answers are checked, not the form of the
        ' answer or the 99 bound.
        For n = 1 To 300
            For Each code In {"D1", "D2", "D3", "D4", "D5", "D6"}
                Dim f = Tukuru(code)
                Tadasii(code, f.dai, f.kota)
            Next
        Next
    End Sub
End Class
