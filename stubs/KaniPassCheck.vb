' Stand-in for the maker's pass check, which can't be had: no pass is known here, so every pass
' that is handed in, with the product IDs and the pass scheme, is refused.
Public Module KaniPassCheck

    ' Returns 0 for a valid pass; this stand-in always returns -1 (refused).
    Public Function Check_KaniPass(strPass As String, strProductID1 As String, strProductID2 As String, intPassHoushiki As Integer) As Integer
        Return -1
    End Function

End Module
