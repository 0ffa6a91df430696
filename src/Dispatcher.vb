''' <summary>
''' Runs one problem kind from its code, such as "D5": the letter names the topic (its place in
''' the alphabet, D = 4) and the digit the kind, so "D5" runs Sikimoji45 on Form41's default
''' instance. The screen is handed back, and its dai and kota (and for D7 dai1, dai2, zan1, zan2,
''' kota1, kota2, kota11 and kota22) hold the new problem.
''' </summary>
Public Module Dispatcher
    Public Function Tukuru(code As String) As Object
        Dim gamen As Object = Nothing
        Select Case Strings.Left(code, 1)
            Case "A"
                gamen = Form11
            Case "C"
                gamen = Form31
            Case "D"
                gamen = Form41
            Case "E"
                gamen = Form51
            Case "F"
                gamen = Form61
            Case "G"
                gamen = Form71
            Case "H"
                gamen = Form81
            Case "I"
                gamen = Form91
        End Select
        CallByName(gamen, "Sikimoji" & (Asc(code) - 64).ToString & Mid(code, 2, 1), CallType.Method)
        Return gamen
    End Function
End Module
