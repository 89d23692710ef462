''' <summary>
''' Trial and pass dialog: on load it shows the trial days left, counted from a first-use date kept
''' in the .ini, and disables the trial button once none are left. Choosing the trial is the only
''' path here that sets intUserComplet to 0.
''' </summary>
Public Class frmKaniPass

    Private Sub frmKaniPass_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim intDay As Integer

        ' Reset first, so closing the dialog any other way leaves -1.
        intUserComplet = -1
        txtMemberHP.Text = strMemberHP
        intDay = Get_FreeDayLeft(Date.Today)
        If intDay > 0 Then
            lblMessage.Text = "試用期間の残りは " & intDay.ToString & " 日です。"
        Else
            lblMessage.Text = "試用期間が終了しました。"
            cmdTrial.Enabled = False
            MessageBox.Show("試用期間が終了しました。", "試用期間終了", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    '試用の残り日数(初回使用日は設定ファイルに保存) 0以下:試用期間終了
    Public Function Get_FreeDayLeft(dtToday As Date) As Integer
        Dim dtFirst As Date
        Dim strFirstDay As String = Get_IniValue("KaniPass", "FirstDay", "")

        If strFirstDay.Length = 0 Then
            WritePrivateProfileString("KaniPass", "FirstDay", dtToday.ToString("yyyyMMdd"), Get_IniFilePath())
            Return intFreeDay
        End If
        ' A stored date that does not parse or lies after today counts as expired. With intFreeDay
        ' 7 and first day 12/1, 12/7 gives 7 - 6 = 1 and 12/8 gives 0.
        If Date.TryParseExact(strFirstDay, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtFirst) = False OrElse dtFirst > dtToday Then Return 0
        Return intFreeDay - (dtToday - dtFirst).Days
    End Function

    Private Sub cmdPass_Click(sender As Object, e As EventArgs) Handles cmdPass.Click
        If Check_KaniPass(txtPass.Text.Trim, strProductID1, strProductID2, intPassHoushiki) <> 0 Then
            MessageBox.Show("パスが正しくありません。", "パス登録", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub cmdTrial_Click(sender As Object, e As EventArgs) Handles cmdTrial.Click
        intUserComplet = 0
        Me.Close()
    End Sub

End Class
