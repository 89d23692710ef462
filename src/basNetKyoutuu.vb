Imports System.IO
Imports System.Text

''' <summary>
''' Shared helpers and global settings: finding and reading the .ini beside the executable, asking
''' for a save path, exporting a grid to a quoted Shift_JIS CSV, small date and masking string
''' helpers, and checking a web page for a newer version. Get_IniFilePath is the one place the .ini
''' path is built, so Get_IniValue here and the profile writes in other modules all use the same
''' file. Auto_Update reads strUpdateURL, which must be set before it is called.
''' </summary>
Module basNetKyoutuu
    ''' <summary>
    ''' Page that Auto_Update downloads and scans; it is also named in the message telling the user
    ''' where to download.
    ''' </summary>
    Public strUpdateURL As String = ""
    ''' <summary>
    ''' frmKaniPass sets -1 when it loads and 0 when the trial is chosen; the tests set 1 to get
    ''' unrestricted searches.
    ''' </summary>
    Public intUserComplet As Integer = -1
    Public intDedbugMode As Integer = 0
    Public strStartUpCommand As String = ""

    '試用・パス
    Public intFreeDay As Integer
    Public strProductID1 As String = ""
    Public strProductID2 As String = ""
    Public intPassHoushiki As Integer
    Public strMemberHP As String = ""

    'EXEのあるフォルダ
    Public Function Get_AppPath2() As String
        Return My.Application.Info.DirectoryPath
    End Function

    'EXE名(拡張子なし)
    Public Function Get_AppExeName2() As String
        Return My.Application.Info.AssemblyName
    End Function

    '設定ファイル(EXE名.ini)のパス
    Public Function Get_IniFilePath() As String
        Dim strAppPath As String = Get_AppPath2()
        ' The separator is added only when missing, so "C:\Tools" with assembly name "Sample"
        ' gives "C:\Tools\Sample.ini", and "C:\Tools\" gets no doubled backslash.
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        Return strAppPath & Get_AppExeName2() & ".ini"
    End Function

    '設定ファイルの値(無い時はstrDefault)
    Public Function Get_IniValue(strSection As String, strKey As String, strDefault As String) As String
        Dim sbValue As New StringBuilder(256)
        ' The returned count of copied characters cuts the buffer; the value, or strDefault when
        ' the key or file is missing, is limited to 255 characters by the 256-character buffer.
        Dim lngLen As Integer = GetPrivateProfileString(strSection, strKey, strDefault, sbValue, sbValue.Capacity, Get_IniFilePath())
        Return sbValue.ToString(0, lngLen)
    End Function

    '起動時引数
    Public Function Get_CommandLine() As String
        Return String.Join(" ", My.Application.CommandLineArgs)
    End Function

    '保存ファイル名の選択(キャンセル時は"")
    Public Function Save_FileName(strFileName As String, strFolder As String, strFilter As String, strTitle As String) As String
        Using dlgSave As New SaveFileDialog
            dlgSave.FileName = strFileName
            dlgSave.InitialDirectory = strFolder
            dlgSave.Filter = strFilter
            dlgSave.Title = strTitle
            If dlgSave.ShowDialog() = DialogResult.OK Then Return dlgSave.FileName
        End Using
        Return ""
    End Function

    'グリッドの内容をCSV(Shift_JIS)に出力する 0:正常
    Public Function DGV2CSV(dgvData As DataGridView, strFilePath As String) As Integer
        Dim lstLine As New List(Of String)
        Try
            ' False overwrites an existing file; any exception while opening or writing becomes
            ' -1.
            Using swCSV As New StreamWriter(strFilePath, False, Encoding.GetEncoding("Shift_JIS"))
                For Each dgvColumn As DataGridViewColumn In dgvData.Columns
                    lstLine.Add(Quote_CSV(dgvColumn.HeaderText))
                Next
                swCSV.WriteLine(String.Join(",", lstLine))
                For Each dgvRow As DataGridViewRow In dgvData.Rows
                    lstLine.Clear()
                    For Each dgvCell As DataGridViewCell In dgvRow.Cells
                        ' Convert.ToString turns a Nothing cell value into "", so empty cells
                        ' become "" fields.
                        lstLine.Add(Quote_CSV(Convert.ToString(dgvCell.Value)))
                    Next
                    swCSV.WriteLine(String.Join(",", lstLine))
                Next
            End Using
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function Quote_CSV(strValue As String) As String
        ' Every field is quoted and inner quotes doubled, so He said "hi" becomes "He said ""hi"""
        ' and commas inside a value stay in one field.
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    'yyyyMMdd → yyyy/MM/dd
    Public Function ConvertData_YYYYMMDD(strDate As String, strMode As String) As String
        ' Anything not exactly eight characters is returned unchanged; digits are not checked.
        If strDate.Length <> 8 Then Return strDate
        Return strDate.Substring(0, 4) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(6, 2)
    End Function

    '匿名表示 先頭intKeep文字を残し、他の文字をstrMaskにする
    Public Function Convert_Tokumei(strValue As String, intKeep As Integer, strMask As String) As String
        If strValue.Length <= intKeep Then Return strValue
        ' StringBuilder.Insert repeats strMask once per hidden character: "00002" with 3 kept and
        ' "X" gives "000XX".
        Return strValue.Substring(0, intKeep) & New StringBuilder().Insert(0, strMask, strValue.Length - intKeep).ToString
    End Function

    'バージョンアップ確認 1:新しいバージョンあり 0:最新 -1:エラー
    Public Function Auto_Update() As Integer
        Dim strPage As String
        Dim verNew As Version = Nothing
        Dim verNow As Version = Norm_Version(My.Application.Info.Version)
        Try
            Using wcUpdate As New Net.WebClient
                wcUpdate.Encoding = Encoding.UTF8
                strPage = wcUpdate.DownloadString(strUpdateURL)
            End Using
            ' Every x.y.z or x.y.z.w number on the page is a candidate and the highest wins, so a
            ' page with 0.9.0 and 1.0.1 yields 1.0.1.
            For Each mtVersion As RegularExpressions.Match In RegularExpressions.Regex.Matches(strPage, "\d+\.\d+\.\d+(\.\d+)?")
                Dim verPage As Version = Norm_Version(New Version(mtVersion.Value))
                If verNew Is Nothing OrElse verPage > verNew Then verNew = verPage
            Next
            If verNew Is Nothing Then
                MessageBox.Show("バージョン情報が見つかりません。", "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return -1
            End If
            If verNew > verNow Then
                MessageBox.Show("新しいバージョン(" & verNew.ToString & ")があります。" & vbCrLf & strUpdateURL & " からダウンロードして下さい。", "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 1
            End If
            MessageBox.Show("お使いのバージョン(" & verNow.ToString & ")は最新です。", "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return 0
        Catch ex As Exception
            MessageBox.Show("バージョン情報を取得できませんでした。" & vbCrLf & ex.Message, "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

    Private Function Norm_Version(verValue As Version) As Version
        Return New Version(verValue.Major, verValue.Minor, Math.Max(verValue.Build, 0), Math.Max(verValue.Revision, 0))
    End Function

End Module
