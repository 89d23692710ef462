Imports System.Text

' 検索 and CSV出力 through frmMain against the ORCA stand-in (stubs/orca_db.sql).
Public Class SearchTests

    ''' <summary>
    ''' Sets frmMain's filters, clicks Search while Answer_Dialogs closes any modal dialog, and
    ''' returns each grid row as its cell values joined with commas, with empty cells as nothing
    ''' between the commas.
    ''' </summary>
    Private Function Search(frmTest As frmMain, strGainyu As String, strKa As String, blnSortNum As Boolean, dtFrom As Date, dtTo As Date) As List(Of String)
        frmTest.cmbGainyu.Text = strGainyu
        frmTest.cmbKa.Text = strKa
        frmTest.optSort1.Checked = blnSortNum
        ' Both option buttons are set, so the order does not depend on the previous search.
        frmTest.optSort2.Checked = Not blnSortNum
        frmTest.txtSDay1.Value = dtFrom
        frmTest.txtSDay2.Value = dtTo
        Answer_Dialogs(Sub() frmTest.cmdSearch.PerformClick())
        Return frmTest.dgvData.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList
    End Function

    <Fact>
    Public Sub Search_ListsEachPatientDayKaAndGainyu_AndWritesCsv()
        Using frmTest As frmMain = Start_Main()
            ' Start_Main answers the pass dialog with the trial button, so the program starts in
            ' trial.
            Assert.Equal(0, intUserComplet)
            Assert.EndsWith(" - 試用中", frmTest.Text)
            Assert.Equal({"01-内科", "13-皮膚科", "26-眼科"}, frmTest.cmbKa.Items.Cast(Of String).ToArray)
            Assert.True(frmTest.mnuHelpManual.Enabled)
            ' 1 lifts the trial limit; left at 0, the same search lists only men.
            intUserComplet = 1
            Dim lstRows = Search(frmTest, "", "", False, #11/2/2026#, #11/6/2026#)
            Assert.Equal("検索結果  9件", frmTest.GroupBox2.Text)
            ' Rows come grouped by 外来 then 入院, then by department code, and within a group in フリガナ
            ' order when number sort is off; S64.01.07 and H01.01.08 show the Showa to Heisei
            ' switch.
            Assert.Equal({"00002,佐藤 花子,サトウ ハナコ,女,S64.01.07,外来,内科,2026/11/02,〇,,〇",
                          "00003,鈴木 一郎,スズキ イチロウ,男,H01.01.08,外来,内科,2026/11/03,,,〇",
                          "00001,山田 太郎,ヤマダ タロウ,男,S45.01.01,外来,内科,2026/11/02,〇,〇,",
                          "00005,伊藤 健,イトウ ケン,男,S01.12.25,外来,皮膚科,2026/11/04,,,〇",
                          "00001,山田 太郎,ヤマダ タロウ,男,S45.01.01,外来,皮膚科,2026/11/04,,,〇",
                          "00002,佐藤 花子,サトウ ハナコ,女,S64.01.07,外来,眼科,2026/11/05,,,〇",
                          "00006,渡辺 次郎,ワタナベ ジロウ,男,S30.03.15,外来,眼科,2026/11/05,〇,,",
                          "00003,鈴木 一郎,スズキ イチロウ,男,H01.01.08,入院,内科,2026/11/03,〇,〇,",
                          "00004,高橋 幸子,タカハシ サチコ,女,R01.05.01,入院,内科,2026/11/03,〇,,"}, lstRows)

            Dim strCsvPath As String = IO.Path.GetTempFileName()
            Assert.Equal(0, DGV2CSV(frmTest.dgvData, strCsvPath))
            Dim strLines() As String = IO.File.ReadAllLines(strCsvPath, Encoding.GetEncoding("Shift_JIS"))
            Assert.Equal("""患者番号"",""氏名"",""フリガナ"",""性別"",""生年月日"",""外入"",""診療科"",""処方日"",""内服"",""頓服"",""外用""", strLines(0))
            ' Stripping the quotes from each CSV line must give back the grid row exactly, so the
            ' export adds nothing but the quoting.
            Assert.Equal(lstRows, strLines.Skip(1).Select(Function(s) s.Replace("""", "")).ToList)
        End Using
    End Sub

    <Fact>
    Public Sub Search_FiltersAndSortOrders()
        Using frmTest As frmMain = Start_Main()
            intUserComplet = 1
            ' 7 outpatient plus 2 inpatient rows make up the 9 of the unfiltered search.
            Assert.True(Search(frmTest, "外来のみ", "", False, #11/2/2026#, #11/6/2026#).All(Function(s) s.Contains(",外来,")))
            Assert.Equal(7, frmTest.dgvData.Rows.Count)
            Assert.True(Search(frmTest, "入院のみ", "", False, #11/2/2026#, #11/6/2026#).All(Function(s) s.Contains(",入院,")))
            Assert.Equal(2, frmTest.dgvData.Rows.Count)
            Assert.Equal({"00005", "00001"}, Search(frmTest, "", "13-皮膚科", False, #11/2/2026#, #11/6/2026#).Select(Function(s) s.Substring(0, 5)))
            ' With number sort the same two 皮膚科 rows swap, putting 00001 before 00005.
            Assert.Equal({"00001", "00005"}, Search(frmTest, "", "13-皮膚科", True, #11/2/2026#, #11/6/2026#).Select(Function(s) s.Substring(0, 5)))
            Assert.Equal({"00001", "00002", "00003"}, Search(frmTest, "", "", True, #11/2/2026#, #11/3/2026#).Take(3).Select(Function(s) s.Substring(0, 5)))
        End Using
    End Sub

    <Fact>
    Public Sub Search_InTrialListsMenOnly_AfterItsMessage()
        Using frmTest As frmMain = Start_Main()
            Dim lstRows = Search(frmTest, "", "", False, #11/2/2026#, #11/6/2026#)
            ' With intUserComplet still 0, Search shows the 試用制限 dialog and lists only the 6 male
            ' rows of the 9.
            Assert.Contains("試用制限", lstDialogs)
            Assert.Equal(6, lstRows.Count)
            Assert.True(lstRows.All(Function(s) s.Contains(",男,")))
        End Using
    End Sub

    <Fact>
    Public Sub Search_AfterOneThatFoundNothing_StillWorks()
        Using frmTest As frmMain = Start_Main()
            intUserComplet = 1
            Assert.Empty(Search(frmTest, "", "", False, #12/1/2026#, #12/1/2026#))
            Assert.Equal("検索結果  0件", frmTest.GroupBox2.Text)
            Assert.Equal(9, Search(frmTest, "", "", False, #11/2/2026#, #11/6/2026#).Count)
            ' No dialog at all means no query error was reported after the empty search.
            Assert.Empty(lstDialogs)
        End Using
    End Sub

    <Fact>
    Public Sub Search_InTokumeiMode_MasksNumberAndNames()
        Using frmTest As frmMain = Start_Main()
            intUserComplet = 1
            strTokumeiMode = "1"
            ' The patient number keeps 3 characters and is masked with X; the kanji name keeps 1
            ' and the kana name 2, masked with ◎, so "サトウ ハナコ" (7 characters) gives "サト" and 5
            ' marks.
            Assert.StartsWith("000XX,佐◎◎◎◎,サト◎◎◎◎◎,女,", Search(frmTest, "", "", False, #11/2/2026#, #11/2/2026#)(0))
        End Using
    End Sub

    <Fact>
    Public Sub Wareki_AtEraBoundaries_AndDateRules()
        ' Each era starts on its first day and the day before it still belongs to the previous
        ' era; text that is not a full date comes back unchanged.
        Assert.Equal({"M45.07.29", "T01.07.30", "T15.12.24", "S01.12.25", "S64.01.07", "H01.01.08", "H31.04.30", "R01.05.01", "", "1970"},
                     {"19120729", "19120730", "19261224", "19261225", "19890107", "19890108", "20190430", "20190501", "", "1970"}.Select(AddressOf Convert_ORCADate_Wareki2))
        Assert.Equal("2026/11/02", ConvertData_YYYYMMDD("20261102", ""))
        Assert.Equal("12", Convert_Tokumei("12", 3, "X"))
    End Sub

End Class
