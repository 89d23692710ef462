''' <summary>
''' Reads the anonymous-mode flag from the Option/Tokumei INI entry into the shared strTokumeiMode
''' field and writes that field back; Put_Sys saves whatever the field holds.
''' </summary>
Module basORCA_SyohoDay_Count
    Public strTokumeiMode As String = "0"

    Public Function Get_Sys() As Integer
        Dim lngRtn As Integer
        Dim strWorkTokumeiFlg As String = ""

        '匿名モード
        strWorkTokumeiFlg = Get_IniValue("Option", "Tokumei", "0")
        ' Any stored value other than "1" normalises to "0".
        If strWorkTokumeiFlg = "1" Then
            strTokumeiMode = "1"
        Else
            strTokumeiMode = "0"
        End If
        lngRtn = 0

        Return lngRtn
    End Function

    Public Function Put_Sys() As Integer
        Dim lngRtn As Integer = 0
        Dim lngRet As Integer
        Dim strWorkTokumeiFlg As String = ""

        strWorkTokumeiFlg = strTokumeiMode
        lngRtn = WritePrivateProfileString("Option", "Tokumei", strWorkTokumeiFlg, Get_IniFilePath())
        ' A zero result from WritePrivateProfileString means the write failed, which is reported
        ' as -1.
        If lngRtn = 0 Then
            lngRet = -1
        Else
            lngRet = 0
        End If

        Return lngRet
    End Function

End Module
