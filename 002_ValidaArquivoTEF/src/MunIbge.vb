' Validates a municipality code by searching ArrMunIbge one slot at a time; Initialize fills that
' array, so it must be called first.
Partial Class MunIbge
    Dim ii As Integer
    Dim ArrMunIbge() As Long

    Public Sub Initialize()
        ReDim ArrMunIbge(5573)
        ii = 1
        Call CarregaMunIbge_11_21()
        Call CarregaMunIbge_22_25()
        Call CarregaMunIbge_26_29()
        Call CarregaMunIbge_31()
        Call CarregaMunIbge_32_35()
        Call CarregaMunIbge_41_42()
        Call CarregaMunIbge_43_51()
        Call CarregaMunIbge_52_53()
        ' The search limit becomes 5573, so slots 1 to 5573 are scanned; slot 0 never is.
        ii = UBound(ArrMunIbge)
    End Sub

    ''' <summary>
    ''' Returns False if nothing matches, including before Initialize, when ii is 0.
    ''' </summary>
    Function ValidaMunIbge(ByVal codMunIBGE As Long) As Boolean
        Dim i As Integer
        For i = 1 To ii
            If ArrMunIbge(i) = codMunIBGE Then
                ValidaMunIbge = True
                Exit For
            End If
        Next
    End Function

End Class
