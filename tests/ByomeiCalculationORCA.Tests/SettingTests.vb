' ORCA設定 (frmORCASetting2_2): 保存した値を Get_Sys_ORCA2 が読み、キャンセルは何も変えない
Public Class SettingTests
    <Fact>
    Public Sub Save_WritesTheIni_ThatGetSysORCA2ReadsBack()
        Reset_Ini()
        Dim strShown As String = ""
        Using dw As New DialogWatcher(
            Sub(dlg)
                With CType(dlg, frmORCASetting2_2)
                    ' Records what Load copied from the module fields before the boxes are edited.
                    strShown = .txtIPAddress.Text & "|" & .txtDBName.Text
                    .txtIPAddress.Text = "orca-server"
                    .txtPort.Text = "5433"
                    .txtDBName.Text = "orca2"
                    .txtUser.Text = "user1"
                    ' A value containing "=" checks that reading keeps everything after the first
                    ' "=".
                    .txtPassword.Text = "pass=1"
                    ' OK saves through Put_Sys_ORCA2 and closes the dialog, which lets ShowDialog
                    ' return.
                    .cmdOK.PerformClick()
                End With
            End Sub)
            Using frm As New frmORCASetting2_2
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal("127.0.0.1|orca_test", strShown)

        ' Clearing the fields proves that the values asserted next come from the INI.
        strORCAIPAddress = "" : strORCAPort = "" : strORCADBName = "" : strORCAUser = "" : strORCAPassword = ""
        Assert.Equal(0, Get_Sys_ORCA2())
        Assert.Equal({"orca-server", "5433", "orca2", "user1", "pass=1"}, {strORCAIPAddress, strORCAPort, strORCADBName, strORCAUser, strORCAPassword})

        ' Option セクションの値は Get_Sys が読む
        WritePrivateProfileString("Option", "Program1", "orca.exe", Get_IniFile())
        WritePrivateProfileString("Option", "SleepTime", "30", Get_IniFile())
        Assert.Equal(0, Get_Sys())
        Assert.Equal({"orca.exe", "30"}, {strProgram1, strSleepTime})
    End Sub

    <Fact>
    Public Sub Cancel_LeavesTheIniAndTheSettingsAsTheyWere()
        Reset_Ini()
        ' A byte snapshot proves that Cancel rewrites nothing.
        Dim bytBefore As Byte() = IO.File.ReadAllBytes(Get_IniFile())
        Using dw As New DialogWatcher(
            Sub(dlg)
                With CType(dlg, frmORCASetting2_2)
                    .txtIPAddress.Text = "other-server"
                    .txtDBName.Text = "other"
                    ' Cancel closes without copying the edited boxes back to the module fields.
                    .cmdCancel.PerformClick()
                End With
            End Sub)
            Using frm As New frmORCASetting2_2
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal(bytBefore, IO.File.ReadAllBytes(Get_IniFile()))
        ' The fields keep the values Load showed, not the edits.
        Assert.Equal("127.0.0.1", strORCAIPAddress)
        Assert.Equal("orca_test", strORCADBName)
    End Sub
End Class
