''' <summary>
''' Edits the ORCA connection fields kept in basORCA. Load copies the fields into the text boxes, OK
''' writes the trimmed values back and saves them with Put_Sys_ORCA2, and Cancel closes without
''' touching the fields or the INI.
''' </summary>
Public Class frmORCASetting2_2
    ' ORCA の接続設定

    Private Sub frmORCASetting2_2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtIPAddress.Text = strORCAIPAddress
        txtPort.Text = strORCAPort
        txtDBName.Text = strORCADBName
        txtUser.Text = strORCAUser
        txtPassword.Text = strORCAPassword
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        strORCAIPAddress = txtIPAddress.Text.Trim
        strORCAPort = txtPort.Text.Trim
        strORCADBName = txtDBName.Text.Trim
        strORCAUser = txtUser.Text.Trim
        ' The password is not trimmed, so its leading and trailing spaces are kept.
        strORCAPassword = txtPassword.Text
        ' On failure the fields already hold the new values while the INI may keep the old ones,
        ' and the form stays open.
        If Put_Sys_ORCA2() <> 0 Then
            MessageBox.Show("ORCA設定を保存できませんでした。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
