Imports System.Text

Module basORCA_SyohoDay_Count
    Public strTokumeiMode As String = "0"

    Public Function Get_Sys() As Integer
        Dim lngRtn As Integer
        Dim lngSize As Integer
        Dim lngLen As Integer
        Dim sbPath As New StringBuilder
        Dim strIniFilePath As String
        Dim strAppPath As String
        Dim strWorkTokumeiFlg As String = ""

        sbPath.Capacity = 256
        strAppPath = basNetKyoutuu.Get_AppPath2()
        ' Appending the separator only when missing joins the file name with exactly one
        ' backslash.
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        ' The settings file is the executable's name plus ".ini" in that folder.
        strIniFilePath = strAppPath & basNetKyoutuu.Get_AppExeName2() & ".ini"

        '匿名モード
        lngSize = sbPath.Capacity
        lngLen = GetPrivateProfileString("Option", "Tokumei", "0", sbPath, lngSize, strIniFilePath)
        strWorkTokumeiFlg = sbPath.ToString(0, lngLen)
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
        Dim strIniFilePath As String
        Dim strAppPath As String
        Dim strWorkTokumeiFlg As String = ""

        strAppPath = basNetKyoutuu.Get_AppPath2()
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        strIniFilePath = strAppPath & basNetKyoutuu.Get_AppExeName2() & ".ini"

        strWorkTokumeiFlg = strTokumeiMode
        lngRtn = WritePrivateProfileString("Option", "Tokumei", strWorkTokumeiFlg, strIniFilePath)
        If lngRtn = 0 Then
            lngRet = -1
        Else
            lngRet = 0
        End If

        Return lngRet
    End Function

End Module
