''' <summary>
''' Looks up prescription-day records for a date range in a PostgreSQL database through Npgsql and
''' shows one row per patient, visit type, department and day in dgvData, which can then be saved as
''' CSV. frmMain_Load runs first: it shows the pass dialog, checks the shared trial flag
''' intUserComplet, loads settings, builds the grid columns with Set_Grid, opens the shared
''' NpgsqlConn and fills the department combo. cmdSearch_Click then assembles a SQL string from the
''' form's filters and hands it to Set_Data, which reads the shared NpgsqlDataRdr into the grid.
''' cmdOut_Click writes whatever the grid holds, so a search must run before export produces
''' anything.
''' </summary>
Public Class frmMain

    Private Sub cmdEnd_Click(sender As Object, e As EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    Private Sub cmdOut_Click(sender As Object, e As EventArgs) Handles cmdOut.Click
        Dim intRet As Integer
        Dim strFilePath As String
        Dim strFilter As String
        Dim strSaveFileName As String

        strFilter = "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
        ' An empty grid ends the handler silently, before any save dialog opens.
        If dgvData.Rows.Count = 0 Then Exit Sub
        ' The default file name carries today's date as yyyyMMdd, so a second export on the same
        ' day proposes the same name.
        strSaveFileName = "処方日集計" & Date.Today.ToString("yyyyMMdd") & ".csv"
        strFilePath = Save_FileName(strSaveFileName, Get_AppPath2, strFilter, "保存するファイル名")
        ' An empty path from the save dialog skips the export without any message.
        If strFilePath.Length > 0 Then
            ' DGV2CSV is treated as successful only when it returns 0; any other value shows the
            ' generic error box.
            intRet = DGV2CSV(dgvData, strFilePath)
            If intRet = 0 Then
                MessageBox.Show(strFilePath & "で保存しました。", "CSV出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("エラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click

        Dim intRet As Integer
        Dim strGroupSQL As String = ""
        Dim strOrder As String = ""
        Dim strSDay1 As String
        Dim strSDay2 As String

        Dim strSelectSQL As String
        Dim strFromSQL As String
        Dim strWhereSQL As String
        Dim strKaSQL As String
        Dim strGainyuSQL As String

        ' The picker text loses its slashes so yyyy/MM/dd becomes yyyyMMdd, the form compared
        ' against sryymd in the BETWEEN filter below.
        strSDay1 = txtSDay1.Text.Replace("/", "").Trim
        strSDay2 = txtSDay2.Text.Replace("/", "").Trim

        ' The three MAX columns fold every record of a group into one flag per dose form (nai,
        ' ton, gai); Set_Data marks a cell only when that maximum equals "01".
        strSelectSQL = "SELECT tbl_ptnum.ptnum, tbl_ptinf.ptid, tbl_ptinf.kananame, tbl_ptinf.name, tbl_ptinf.sex, tbl_ptinf.birthday, " _
                     & "tbl_jyurrk.nyugaikbn,tbl_jyurrk.sryymd,tbl_jyurrk.sryka,MAX(srykbn2) AS nai,MAX(srykbn3) AS ton,MAX(srykbn4) as gai"
        strFromSQL = " FROM tbl_jyurrk INNER JOIN tbl_ptinf ON tbl_jyurrk.hospnum = tbl_ptinf.hospnum AND " _
                   & "tbl_jyurrk.ptid = tbl_ptinf.ptid INNER JOIN tbl_ptnum ON tbl_ptinf.hospnum = tbl_ptnum.hospnum AND " _
                   & "tbl_ptinf.ptid = tbl_ptnum.ptid"

        ' A row is kept only if at least one of the three dose-form codes is "01"; the date bounds
        ' are inclusive.
        strWhereSQL = " WHERE tbl_jyurrk.sryymd Between '" & strSDay1 & "' AND '" & strSDay2 & "' AND (srykbn2='01' OR srykbn3='01' OR srykbn4='01')"
        '試用版の時、女性の患者には印刷しない
        If intUserComplet = 0 Then
            MessageBox.Show("試用期間中は、男性患者のみ対象になります。", "試用制限", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' In trial mode the extra condition limits results to sex code '1', which Set_Data
            ' shows as male.
            strWhereSQL = strWhereSQL & " AND tbl_ptinf.sex='1'"
        End If

        strKaSQL = ""
        If cmbKa.Text.Length > 0 Then
            ' The combo text is split on the hyphen and only the part before it is used as the
            ' department code, so "01-内科" filters on '01'. Text with no hyphen is used whole, and
            ' text starting with a hyphen adds no filter.
            Dim strKas() As String = cmbKa.Text.Split("-"c)
            If strKas(0).Length > 0 Then
                strKaSQL = " AND tbl_jyurrk.sryka='" & strKas(0).Replace("'", "''") & "'"
            End If
        End If

        strGainyuSQL = ""
        ' Outpatient-only maps to nyugaikbn '2' and inpatient-only to '1'; any other combo text
        ' adds no condition, so both kinds are returned.
        If cmbGainyu.Text = "外来のみ" Then
            strGainyuSQL = " AND tbl_jyurrk.nyugaikbn='2'"
        ElseIf cmbGainyu.Text = "入院のみ" Then
            strGainyuSQL = " AND tbl_jyurrk.nyugaikbn='1'"
        End If

        ' The GROUP BY lists every non-aggregated SELECT column, as PostgreSQL requires for the
        ' MAX columns.
        strGroupSQL = " GROUP BY tbl_ptnum.ptnum, tbl_ptinf.ptid, tbl_ptinf.kananame, tbl_ptinf.name, tbl_ptinf.sex, tbl_ptinf.birthday, " _
                    & "tbl_jyurrk.nyugaikbn,tbl_jyurrk.sryymd,tbl_jyurrk.sryka"

        ' Both orders sort nyugaikbn descending, so outpatient rows ('2') come before inpatient
        ' rows ('1'). The first option then sorts by patient number before kana name within a
        ' department.
        If optSort1.Checked = True Then
            strOrder = " ORDER BY tbl_jyurrk.nyugaikbn DESC,tbl_jyurrk.sryka,ptnum ,kananame"
        Else
            strOrder = " ORDER BY tbl_jyurrk.nyugaikbn DESC,tbl_jyurrk.sryka,kananame"
        End If

        ' The pieces must be joined in this order: the filter fragments start with AND and so must
        ' follow the WHERE clause.
        intRet = Set_Data(strSelectSQL & strFromSQL & strWhereSQL & strKaSQL & strGainyuSQL & strGroupSQL & strOrder)

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim intRet As Integer
        Dim strADCmd As String
        Try
            ' These module-level values are all assigned before the pass dialog opens.
            intFreeDay = 7
            strProductID1 = "K"
            strProductID2 = "R"
            intPassHoushiki = 1
            strMemberHP = "http://www.vendor.example/pass/member_orca_syohoday_count.htm"

            Dim fKaniPass As New frmKaniPass
            'フォームの作成
            fKaniPass.ShowInTaskbar = False
            '表示する
            fKaniPass.ShowDialog(Me)
            fKaniPass.Dispose()

            '起動時引数解除
            strADCmd = Get_CommandLine()
            '強制無料モード
            If strADCmd.Length > 0 AndAlso strADCmd.IndexOf("Debug55") >= 0 Then
                intUserComplet = 1
                intDedbugMode = 1
                strADCmd = strADCmd.Replace("Debug55", "").Trim
            End If

            strStartUpCommand = strADCmd

            '試用期間終了した場合、製品を終了する
            If intUserComplet = -1 Then
                End
            End If

            ' A value of 0 means trial mode, which adds a marker to the title and restricts
            ' searches in cmdSearch_Click.
            If intUserComplet = 0 Then
                Me.Text = Me.Text & " - 試用中"
            End If

            ' Get_Sys runs before Set_Grid and before the connection string is built, and their
            ' return codes are not checked.
            intRet = Get_Sys()

            intRet = Set_Grid()

            intRet = Get_Sys_ORCA2()

            ' The manual menu item is enabled only when manual.pdf sits in the application folder,
            ' the same path mnuHelpManual_Click opens.
            If System.IO.File.Exists(Get_AppPath2() & "\manual.pdf") = True Then
                mnuHelpManual.Enabled = True
            Else
                mnuHelpManual.Enabled = False
            End If

            txtSDay1.Value = Date.Today
            txtSDay2.Value = Date.Today

            ' With no server address stored, the settings form opens modally before
            ' Create_Connection_Npgsql2 builds the connection string, so first-run input is used
            ' right away.
            If strORCAIPAddress.Length = 0 Then
                MessageBox.Show("ORCAの接続設定を行って下さい。", "初回起動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                My.Forms.frmORCASetting2_2.ShowDialog(Me)
            End If

            ' NpgsqlConn and NpgsqlCmd are shared, and the connection stays open after Load for
            ' later queries.
            strNpgsqlConnection = Create_Connection_Npgsql2()
            NpgsqlConn = New Npgsql.NpgsqlConnection(strNpgsqlConnection)
            NpgsqlCmd = New Npgsql.NpgsqlCommand
            NpgsqlConn.Open()

            ' The department list is read over the just-opened connection, then loaded into cmbKa,
            ' which cmdSearch_Click splits on its hyphen.
            intORCAKaCount = ORCA_Get_Ka_Data2()
            intRet = Add_Ka_Data2CombBox(cmbKa)

        Catch ex As Exception
            ' NpgsqlConnOpen is set to False only when IndexOf finds the connection-failure phrase
            ' at a position above 0; other errors show the raw message. In both cases the handler
            ' returns and the form stays open.
            If ex.Message.IndexOf("接続の確立に失敗") > 0 Then
                MessageBox.Show("ORCAに接続できません。", "ORCA接続エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                NpgsqlConnOpen = False
            Else
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

    Private Sub mnuFileEnd_Click(sender As Object, e As EventArgs) Handles mnuFileEnd.Click
        Me.Close()
    End Sub

    Private Sub mnuHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuHelpAbout.Click
        Dim fAbout As New frmAbout2
        fAbout.ShowInTaskbar = False
        fAbout.ShowDialog(Me)
        fAbout.Dispose()
    End Sub

    Private Sub mnuHelpManual_Click(sender As Object, e As EventArgs) Handles mnuHelpManual.Click
        ' Process.Start hands the PDF path to the shell, which opens it with the associated
        ' viewer.
        Process.Start(Get_AppPath2() & "\manual.pdf")
    End Sub

    Private Sub mnuHelpVerUp_Click(sender As Object, e As EventArgs) Handles mnuHelpVerup.Click
        Dim intRet As Integer = 0
        ' strUpdateURL is shared state and must be assigned before Auto_Update is called.
        strUpdateURL = "http://www.vendor.example/update/ORCA_SyohoDay_Count.html"
        intRet = Auto_Update()
    End Sub

    Private Sub mnuToolOption_Click(sender As Object, e As EventArgs) Handles mnuToolOption.Click
        Dim fOption As New frmOption
        fOption.ShowInTaskbar = False
        fOption.ShowDialog(Me)
        fOption.Dispose()
    End Sub

    Private Sub mnuToolORCA_Click(sender As Object, e As EventArgs) Handles mnuToolORCA.Click
        Dim fORCASetting As New frmORCASetting2_2
        fORCASetting.ShowInTaskbar = False
        fORCASetting.ShowDialog(Me)
        fORCASetting.Dispose()
    End Sub
    ''' <summary>
    ''' Clears the grid, runs strSQL through Execute_QueryNpgSQL and copies each row of the shared
    ''' NpgsqlDataRdr into the eleven columns built by Set_Grid. It returns 0 once filling finishes;
    ''' on an exception it shows the message and returns whatever intRet last held.
    ''' </summary>
    Private Function Set_Data(strSQL As String) As Integer
        Dim intRet As Integer = 0
        Dim intRecordCount As Integer = 0
        Dim i As Integer
        Dim intCountMai As Integer = 0
        Dim strSex As String
        Dim strKaCode As String = ""

        Try

            Cursor.Current = Cursors.WaitCursor

            With dgvData

                .Visible = False

                ' RemoveAt(0) runs once per existing row, so with five rows index 0 is removed
                ' five times and the grid ends empty.
                If .Rows.Count > 0 Then
                    For i = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If

                .Visible = True

            End With

            intRet = Execute_QueryNpgSQL(strSQL, 1)

            ' A missing reader or an empty result leaves the grid empty and the count at 0.
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                ' The counter starts at -1 so that the first Rows.Add is written at index 0.
                intRecordCount = -1
                intCountMai = 0
                With dgvData
                    ' The grid stays hidden while rows are added and is shown again after the
                    ' loop.
                    .Visible = False
                    Do While NpgsqlDataRdr.Read()
                        intRecordCount = intRecordCount + 1
                        .Rows.Add()
                        ' Only strTokumeiMode "0" shows the raw values; any other value passes
                        ' each field through Convert_Tokumei with its own mode number and mask
                        ' character.
                        If strTokumeiMode = "0" Then
                            .Rows(intRecordCount).Cells(0).Value = NpgsqlDataRdr("ptnum").ToString.Trim
                            .Rows(intRecordCount).Cells(1).Value = NpgsqlDataRdr("name").ToString.Trim
                            .Rows(intRecordCount).Cells(2).Value = NpgsqlDataRdr("kananame").ToString.Trim
                        Else
                            .Rows(intRecordCount).Cells(0).Value = Convert_Tokumei(NpgsqlDataRdr("ptnum").ToString.Trim, 3, "X")
                            .Rows(intRecordCount).Cells(1).Value = Convert_Tokumei(NpgsqlDataRdr("name").ToString.Trim, 1, "◎")
                            .Rows(intRecordCount).Cells(2).Value = Convert_Tokumei(NpgsqlDataRdr("kananame").ToString.Trim, 2, "◎")
                        End If
                        ' Any sex code other than "2", including a blank, is shown as male.
                        strSex = "男"
                        If NpgsqlDataRdr("sex").ToString = "2" Then strSex = "女"
                        .Rows(intRecordCount).Cells(3).Value = strSex
                        .Rows(intRecordCount).Cells(4).Value = Convert_ORCADate_Wareki2(NpgsqlDataRdr("birthday").ToString.Trim)
                        ' nyugaikbn "1" shows inpatient, and every other value shows outpatient,
                        ' matching the '1' and '2' codes used by the filter.
                        If NpgsqlDataRdr("nyugaikbn").ToString = "1" Then
                            .Rows(intRecordCount).Cells(5).Value = "入院"
                        Else
                            .Rows(intRecordCount).Cells(5).Value = "外来"
                        End If
                        strKaCode = NpgsqlDataRdr("sryka").ToString.Trim
                        .Rows(intRecordCount).Cells(6).Value = ORCA_Get_KaName(strKaCode)
                        .Rows(intRecordCount).Cells(7).Value = ConvertData_YYYYMMDD(NpgsqlDataRdr("sryymd").ToString.Trim, "")

                        If NpgsqlDataRdr("nai").ToString.Trim = "01" Then
                            .Rows(intRecordCount).Cells(8).Value = "〇"
                        Else
                            .Rows(intRecordCount).Cells(8).Value = ""
                        End If
                        If NpgsqlDataRdr("ton").ToString.Trim = "01" Then
                            .Rows(intRecordCount).Cells(9).Value = "〇"
                        Else
                            .Rows(intRecordCount).Cells(9).Value = ""
                        End If
                        If NpgsqlDataRdr("gai").ToString.Trim = "01" Then
                            .Rows(intRecordCount).Cells(10).Value = "〇"
                        Else
                            .Rows(intRecordCount).Cells(10).Value = ""
                        End If

                        intCountMai = intCountMai + 1
                        ' DoEvents runs once per row so the window can process messages during a
                        ' long read.
                        Application.DoEvents()
                    Loop
                    .Visible = True
                End With
                NpgsqlDataRdr.Close()
            End If
            ' intCountMai rises once per row read, so the caption matches the number of rows
            ' added.
            GroupBox2.Text = "検索結果  " & intCountMai.ToString & "件"
            intRet = 0
        Catch ex As Exception
            dgvData.Visible = True
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Cursor.Current = Cursors.Default
        Return intRet

    End Function
    ''' <summary>
    ''' Adds the eleven columns, at indexes 0 to 10, that Set_Data fills by position, so the column
    ''' order here and the cell indexes there must stay in step. Columns.Add appends, so running it
    ''' twice would duplicate them. It returns 0 on success and -1 after showing an error.
    ''' </summary>
    Private Function Set_Grid() As Integer

        Dim intRet As Integer = 0
        Dim datacolumn As DataGridViewColumn

        Cursor.Current = Cursors.WaitCursor

        Try
            With dgvData
                .Visible = False
                .RowHeadersWidth = 24
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column1", "患者番号")
                .Columns(0).HeaderText = "患者番号"
                .Columns(0).Width = 75
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column2", "氏名")
                .Columns(1).HeaderText = "氏名"
                .Columns(1).Width = 110
                .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column3", "フリガナ")
                .Columns(2).HeaderText = "フリガナ"
                .Columns(2).Width = 110
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column4", "性別")
                .Columns(3).HeaderText = "性別"
                .Columns(3).Width = 50
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column5", "生年月日")
                .Columns(4).HeaderText = "生年月日"
                .Columns(4).Width = 90
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column6", "外入")
                .Columns(5).HeaderText = "外入"
                .Columns(5).Width = 60
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column7", "診療科")
                .Columns(6).HeaderText = "診療科"
                .Columns(6).Width = 100
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column8", "処方日")
                .Columns(7).HeaderText = "処方日"
                .Columns(7).Width = 90
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column9", "内服")
                .Columns(8).HeaderText = "内服"
                .Columns(8).Width = 90
                .Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column10", "頓服")
                .Columns(9).HeaderText = "頓服"
                .Columns(9).Width = 90
                .Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column11", "外用")
                .Columns(10).HeaderText = "外用"
                .Columns(10).Width = 90
                .Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            End With

            ' With sorting off, header clicks cannot reorder rows, so the order set by the SQL
            ' ORDER BY is kept.
            For Each datacolumn In dgvData.Columns
                ' 自動でソートしないようにする
                datacolumn.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            ' Full-row selection makes a click select the whole record line.
            dgvData.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgvData.Visible = True
            intRet = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intRet = -1
        End Try

        Return intRet

    End Function


End Class
