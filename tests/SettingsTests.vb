' オプション and ORCA設定: what the forms set is in the .ini and read back by Get_Sys / Get_Sys_ORCA2.
Public Class SettingsTests

    <Fact>
    Public Sub Option_TokumeiMode_IsKeptInIni_AndMissingIniReadsDefaults()
        ' Without the .ini every read falls back to its default; the globals are preset to other
        ' values to show they are overwritten.
        IO.File.Delete(Get_IniFilePath())
        strTokumeiMode = "1" : strORCAIPAddress = "x" : strORCAPort = ""
        Assert.Equal(0, Get_Sys())
        Get_Sys_ORCA2()
        Assert.Equal({"0", "", "5432"}, {strTokumeiMode, strORCAIPAddress, strORCAPort})

        ' Show runs Load, so the check box starts from the current setting before the click.
        Using frmTest As New frmOption
            frmTest.Show()
            frmTest.chkTokumei.Checked = True
            frmTest.cmdOK.PerformClick()
        End Using
        ' Resetting the global before Get_Sys shows the "1" came back from the .ini.
        strTokumeiMode = "0"
        Get_Sys()
        Assert.Equal("1", strTokumeiMode)
    End Sub

    <Fact>
    Public Sub ORCASetting_IsKeptInIni_AndShownAgain()
        IO.File.Delete(Get_IniFilePath())
        Get_Sys_ORCA2()
        Using frmTest As New frmORCASetting2_2
            frmTest.Show()
            ' An empty .ini reads the port as 5432, which the form shows.
            Assert.Equal("5432", frmTest.txtPort.Text)
            frmTest.txtIPAddress.Text = "127.0.0.1"
            frmTest.txtPort.Text = "15432"
            frmTest.txtDBName.Text = "orca"
            frmTest.txtUser.Text = "orca_user"
            frmTest.txtPassword.Text = "pass word"
            frmTest.cmdOK.PerformClick()
        End Using
        ' The globals are cleared, so the second form can only show what Get_Sys_ORCA2 read back
        ' from the .ini.
        strORCAIPAddress = "" : strORCAPort = "" : strORCADBName = "" : strORCAUser = "" : strORCAPassword = ""
        Get_Sys_ORCA2()
        Using frmTest As New frmORCASetting2_2
            frmTest.Show()
            Assert.Equal({"127.0.0.1", "15432", "orca", "orca_user", "pass word"},
                         {frmTest.txtIPAddress.Text, frmTest.txtPort.Text, frmTest.txtDBName.Text, frmTest.txtUser.Text, frmTest.txtPassword.Text})
        End Using
        ' Val turns the stored "15432" into the connection string's port.
        Assert.Contains("Port=15432", Create_Connection_Npgsql2())
    End Sub

End Class

' The trial / pass dialog.
Public Class TrialTests

    <Fact>
    Public Sub FreeDays_FirstDayLastDayAndTheDayAfter()
        IO.File.Delete(Get_IniFilePath())
        intFreeDay = 7
        Using frmTest As New frmKaniPass
            ' The first call records 12/1 as the first day and returns all 7 days; 12/7 is 6 days
            ' later, leaving 1; 12/8 leaves 0; 11/30 lies before the first day and counts as
            ' expired.
            Assert.Equal(7, frmTest.Get_FreeDayLeft(#12/1/2026#))
            Assert.Equal(1, frmTest.Get_FreeDayLeft(#12/7/2026#))
            Assert.Equal(0, frmTest.Get_FreeDayLeft(#12/8/2026#))
            Assert.Equal(0, frmTest.Get_FreeDayLeft(#11/30/2026#))
        End Using
    End Sub

    <Fact>
    Public Sub Pass_IsRefused_TypedOrEmpty()
        IO.File.Delete(Get_IniFilePath())
        intFreeDay = 7
        Using frmTest As New frmKaniPass
            frmTest.Show()
            ' Both a typed and an empty pass give exactly one warning dialog and leave
            ' intUserComplet at the -1 set by Load.
            For Each strPass As String In {"ABCD-1234-EFGH", ""}
                frmTest.txtPass.Text = strPass
                Answer_Dialogs(Sub() frmTest.cmdPass.PerformClick())
                Assert.Equal({"パス登録"}, lstDialogs)
                Assert.Equal(-1, intUserComplet)
            Next
        End Using
    End Sub

End Class

' ヘルプ: バージョンアップ確認 through a proxy on this machine that answers with a page, and バージョン情報.
Public Class HelpTests

    Private Function Check_Update(strPage As String) As Integer
        ' Port 0 lets the system pick a free port, and the listener becomes the default web proxy,
        ' so Auto_Update's request reaches it instead of the network.
        Dim tcpProxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        tcpProxy.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(tcpProxy.LocalEndpoint, Net.IPEndPoint).Port)
        ' With no page the listener stops before the request, so the connection fails and
        ' Auto_Update takes its error path.
        If strPage Is Nothing Then tcpProxy.Stop()
        Dim thProxy As New Threading.Thread(
            Sub()
                Using tcpClient = tcpProxy.AcceptTcpClient(), stmClient = tcpClient.GetStream(), rdrRequest As New IO.StreamReader(stmClient)
                    ' The request headers end at a blank line; only then is the HTTP/1.0 answer
                    ' carrying the page sent.
                    Do While rdrRequest.ReadLine().Length > 0
                    Loop
                    Dim bytAnswer = Text.Encoding.UTF8.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & strPage)
                    stmClient.Write(bytAnswer, 0, bytAnswer.Length)
                End Using
            End Sub)
        If strPage IsNot Nothing Then thProxy.Start()
        strUpdateURL = "http://www.vendor.example/update/ORCA_SyohoDay_Count.html"
        Dim intRet As Integer
        Answer_Dialogs(Sub() intRet = Auto_Update())
        tcpProxy.Stop()
        ' Every case, the failed one included, shows exactly one message.
        Assert.Equal({"バージョンアップ確認"}, lstDialogs)
        Return intRet
    End Function

    <Fact>
    Public Sub VersionCheck_NewerSameAndUnreachable()
        Assert.Equal(1, Check_Update("<p>0.9.0</p><p>最新バージョン 1.0.1</p>"))
        Assert.Equal(0, Check_Update("<p>最新バージョン 1.0.0.0</p>"))
        Assert.Equal(-1, Check_Update(Nothing))
    End Sub

    <Fact>
    Public Sub About_ShowsNameVersionAndCopyright()
        Using frmTest As New frmAbout2
            frmTest.Show()
            Assert.Equal({"ORCA 処方日集計", "バージョン 1.0.0.0"}, {frmTest.lblProductName.Text, frmTest.lblVersion.Text})
            Assert.Contains("Copyright", frmTest.lblCopyright.Text)
        End Using
    End Sub

End Class
