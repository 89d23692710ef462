''' <summary>
''' Edits the five ORCA connection settings: load copies the globals into the text boxes, OK copies
''' them back and saves them to the .ini through Put_Sys_ORCA2, and Cancel closes without changing
''' anything.
''' </summary>
Public Class frmORCASetting2_2

    Private Sub frmORCASetting2_2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtIPAddress.Text = strORCAIPAddress
        txtPort.Text = strORCAPort
        If txtPort.Text.Length = 0 Then txtPort.Text = "5432"
        txtDBName.Text = strORCADBName
        txtUser.Text = strORCAUser
        txtPassword.Text = strORCAPassword
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim intRet As Integer

        strORCAIPAddress = txtIPAddress.Text.Trim
        strORCAPort = txtPort.Text.Trim
        strORCADBName = txtDBName.Text.Trim
        strORCAUser = txtUser.Text.Trim
        ' The password is not trimmed, so its spaces are kept.
        strORCAPassword = txtPassword.Text
        intRet = Put_Sys_ORCA2()
        If intRet <> 0 Then
            MessageBox.Show("設定を保存できませんでした。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' The form closes even when saving failed; the globals already hold the new values.
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
