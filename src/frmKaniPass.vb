''' <summary>
''' Shows the trial or licence state that Check_KaniPass computes and lets the user enter a key,
''' continue the trial or quit. Load closes at once when a stored key is valid. Whatever button is
''' used, the result is left in intUserComplet for the code that opened the dialog.
''' </summary>
Public Class frmKaniPass
    ' 簡易パスワード認証 (試用期間と認証キー)

    Private Sub frmKaniPass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRtn As Integer
        ' Refreshes intUserComplet and intZanDay, which the rest of Load reads.
        intRtn = Check_KaniPass()
        ' 認証済みなら入力なしで閉じる
        If intUserComplet = 1 Then
            ' Closing from Load ends the dialog before it shows any input.
            Me.Close()
            Exit Sub
        End If

        lblProduct.Text = "製品コード : " & strProductID1 & strProductID2
        If intUserComplet = 0 Then
            lblZanDay.Text = "試用期間の残りは " & intZanDay.ToString & " 日です。"
        Else
            lblZanDay.Text = "試用期間は終了しました。認証キーを入力して下さい。"
        End If
        ' After the trial ends only a valid key or closing the window leaves the dialog, and
        ' closing leaves intUserComplet at -1.
        cmdTrial.Enabled = (intUserComplet = 0)
    End Sub

    Private Sub cmdPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPass.Click
        ' A wrong key (1) or a failed save (-1) keeps the form open for another try.
        Select Case Put_PassKey(txtKey.Text)
            Case 0
                MessageBox.Show("認証しました。", "認証完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Case 1
                MessageBox.Show("認証キーが正しくありません。", "認証エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case Else
                MessageBox.Show("認証キーを保存できませんでした。", "認証エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub

    Private Sub lnkMember_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMember.LinkClicked
        Try
            System.Diagnostics.Process.Start(strMemberHP)
        Catch ex As Exception
            MessageBox.Show(strMemberHP & " を開けません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub cmdTrial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrial.Click
        ' 試用で起動 (試用期間内のときだけ押せる)
        Me.Close()
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        ' 起動しない
        intUserComplet = -1
        Me.Close()
    End Sub
End Class
