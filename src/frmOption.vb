''' <summary>
''' Switches anonymous display: the check box mirrors strTokumeiMode ("1" is on, any other value
''' off), and OK stores "1" or "0" and saves through Put_Sys, closing even when saving fails.
''' </summary>
Public Class frmOption

    Private Sub frmOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        chkTokumei.Checked = (strTokumeiMode = "1")
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim intRet As Integer

        If chkTokumei.Checked = True Then
            strTokumeiMode = "1"
        Else
            strTokumeiMode = "0"
        End If
        intRet = Put_Sys()
        If intRet <> 0 Then
            MessageBox.Show("設定を保存できませんでした。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
