''' <summary>
''' Holds the ORCA PostgreSQL connection settings and the department list as globals shared with the
''' forms. Get_Sys_ORCA2 and Put_Sys_ORCA2 move the five settings between the globals and the [ORCA]
''' section of the .ini, Create_Connection_Npgsql2 builds an Npgsql connection string from them, and
''' Execute_QueryNpgSQL runs SQL on the shared connection and command. ORCA_Get_Ka_Data2 fills the
''' code and name arrays that Add_Ka_Data2CombBox and ORCA_Get_KaName read, so it has to run first.
''' Convert_ORCADate_Wareki2 turns a yyyyMMdd date into an abbreviated Japanese era date.
''' </summary>
Module basORCA
    'ORCA接続設定
    Public strORCAIPAddress As String = ""
    Public strORCAPort As String = "5432"
    Public strORCADBName As String = ""
    Public strORCAUser As String = ""
    Public strORCAPassword As String = ""

    Public NpgsqlConn As Npgsql.NpgsqlConnection
    Public NpgsqlCmd As Npgsql.NpgsqlCommand
    ''' <summary>
    ''' Holds the last reader opened with intMode 1; the caller reads from it, and it stays open
    ''' until the next Execute_QueryNpgSQL call closes it.
    ''' </summary>
    Public NpgsqlDataRdr As Npgsql.NpgsqlDataReader
    Public NpgsqlConnOpen As Boolean
    Public strNpgsqlConnection As String = ""

    '診療科
    Public intORCAKaCount As Integer = 0
    Public strORCAKaCode() As String = {}
    Public strORCAKaName() As String = {}

    'ORCA接続設定を読み込む
    Public Function Get_Sys_ORCA2() As Integer
        strORCAIPAddress = Get_IniValue("ORCA", "IPAddress", "")
        ' An absent Port key reads as "5432", the PostgreSQL default port.
        strORCAPort = Get_IniValue("ORCA", "Port", "5432")
        strORCADBName = Get_IniValue("ORCA", "DBName", "")
        strORCAUser = Get_IniValue("ORCA", "User", "")
        strORCAPassword = Get_IniValue("ORCA", "Password", "")
        Return 0
    End Function

    'ORCA接続設定を書き込む 0:正常
    Public Function Put_Sys_ORCA2() As Integer
        Dim strIniFilePath As String = Get_IniFilePath()
        ' Starts at 1 and is ANDed with each write's result, so a zero from any write leaves 0;
        ' all five writes are still attempted.
        Dim lngRet As Integer = 1
        lngRet = lngRet And WritePrivateProfileString("ORCA", "IPAddress", strORCAIPAddress, strIniFilePath)
        lngRet = lngRet And WritePrivateProfileString("ORCA", "Port", strORCAPort, strIniFilePath)
        lngRet = lngRet And WritePrivateProfileString("ORCA", "DBName", strORCADBName, strIniFilePath)
        lngRet = lngRet And WritePrivateProfileString("ORCA", "User", strORCAUser, strIniFilePath)
        lngRet = lngRet And WritePrivateProfileString("ORCA", "Password", strORCAPassword, strIniFilePath)
        If lngRet = 0 Then Return -1
        Return 0
    End Function

    Public Function Create_Connection_Npgsql2() As String
        Dim csbORCA As New Npgsql.NpgsqlConnectionStringBuilder
        csbORCA.Host = strORCAIPAddress
        ' Val reads the leading number, so "15432" gives 15432 and a blank or non-numeric port
        ' gives 0.
        csbORCA.Port = CInt(Val(strORCAPort))
        csbORCA.Database = strORCADBName
        csbORCA.Username = strORCAUser
        csbORCA.Password = strORCAPassword
        Return csbORCA.ConnectionString
    End Function

    'SQLを実行する intMode 1:結果をNpgsqlDataRdrに読む 0:正常
    Public Function Execute_QueryNpgSQL(strSQL As String, intMode As Integer) As Integer
        Try
            '前回の読み込みが開いたままだと次のコマンドが実行できない
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.IsClosed = False Then NpgsqlDataRdr.Close()
            NpgsqlDataRdr = Nothing
            ' NpgsqlConn and NpgsqlCmd must already exist; otherwise the resulting exception is
            ' caught and reported like a failed query.
            NpgsqlCmd.Connection = NpgsqlConn
            NpgsqlCmd.CommandText = strSQL
            If intMode = 1 Then
                NpgsqlDataRdr = NpgsqlCmd.ExecuteReader()
            Else
                NpgsqlCmd.ExecuteNonQuery()
            End If
            Return 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ORCA検索エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

    '診療科マスタ(管理コード1005)を読み込み、件数を返す
    Public Function ORCA_Get_Ka_Data2() As Integer
        Dim lstCode As New List(Of String)
        Dim lstName As New List(Of String)
        ' Ordering by kbncd makes the combo box list departments in code order, such as 01, 13,
        ' 26; errors here are not caught and reach the caller.
        Using cmdKa As New Npgsql.NpgsqlCommand("SELECT DISTINCT kbncd, kanritbl FROM tbl_syskanri WHERE kanricd = @kanricd ORDER BY kbncd", NpgsqlConn)
            cmdKa.Parameters.AddWithValue("kanricd", "1005")
            Using rdrKa As Npgsql.NpgsqlDataReader = cmdKa.ExecuteReader()
                Do While rdrKa.Read()
                    lstCode.Add(rdrKa("kbncd").ToString.Trim)
                    '管理テーブルの先頭が診療科名
                    lstName.Add(rdrKa("kanritbl").ToString.Trim.Split(" "c, "　"c)(0))
                Loop
            End Using
        End Using
        ' Both arrays are replaced whole from lists filled in the same loop, so a code and its
        ' name share an index.
        strORCAKaCode = lstCode.ToArray
        strORCAKaName = lstName.ToArray
        Return lstCode.Count
    End Function

    '診療科を「コード-名称」でコンボボックスに追加する
    Public Function Add_Ka_Data2CombBox(cmbKa As ComboBox) As Integer
        cmbKa.Items.Clear()
        For i As Integer = 0 To intORCAKaCount - 1
            cmbKa.Items.Add(strORCAKaCode(i) & "-" & strORCAKaName(i))
        Next
        Return 0
    End Function

    '診療科コード → 名称(ORCA_Get_Ka_Data2で読み込んだ中から)
    Public Function ORCA_Get_KaName(strKaCode As String) As String
        ' Array.IndexOf needs an exact, case-sensitive match; an unknown code is returned as it
        ' came in.
        Dim intIndex As Integer = Array.IndexOf(strORCAKaCode, strKaCode)
        If intIndex < 0 Then Return strKaCode
        Return strORCAKaName(intIndex)
    End Function

    'ORCAの生年月日(yyyyMMdd) → 和暦(例 S45.01.01)
    Public Function Convert_ORCADate_Wareki2(strDate As String) As String
        Dim dtDate As Date
        Dim strGengo As String
        Dim intYear As Integer
        ' Anything that is not a real yyyyMMdd date, such as "" or "1970", is returned unchanged.
        If Date.TryParseExact(strDate, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate) = False Then Return strDate
        ' Eras are tested from newest to oldest, so each date takes the first era whose start day
        ' it has reached.
        If dtDate >= New Date(2019, 5, 1) Then
            strGengo = "R" : intYear = dtDate.Year - 2018
        ElseIf dtDate >= New Date(1989, 1, 8) Then
            strGengo = "H" : intYear = dtDate.Year - 1988
        ElseIf dtDate >= New Date(1926, 12, 25) Then
            ' Years count from the era's year 1: 1970-01-01 gives 1970 - 1925 = 45, "S45.01.01",
            ' while 1989-01-07 is S64 and 1989-01-08 starts H01.
            strGengo = "S" : intYear = dtDate.Year - 1925
        ElseIf dtDate >= New Date(1912, 7, 30) Then
            strGengo = "T" : intYear = dtDate.Year - 1911
        Else
            strGengo = "M" : intYear = dtDate.Year - 1867
        End If
        Return strGengo & intYear.ToString("00") & "." & dtDate.ToString("MM.dd")
    End Function

End Module
