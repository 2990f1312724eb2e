' 試用期間と認証キー (frmKaniPass と basKaniPass)
Public Class KaniPassTests
    ' frmMain と同じ設定で認証画面を開き、表示中の状態を記録して handler で閉じる
    Private Shared Function Show_Pass(ByVal actClose As Action(Of frmKaniPass), Optional ByVal lstMessages As List(Of String) = Nothing) As String
        Dim strShown As String = ""
        ' intFreeDay 20 produces the remaining-day counts asserted in the tests below.
        intFreeDay = 20
        strProductID1 = "Z84"
        strProductID2 = "3Z"
        intPassHoushiki = 1
        ' The handler gets the shown dialog, records the label text and the trial button state as
        ' "text|True", then lets actClose decide how it closes.
        Using dw As New DialogWatcher(
            Sub(dlg)
                Dim frm As frmKaniPass = CType(dlg, frmKaniPass)
                strShown = frm.lblZanDay.Text & "|" & frm.cmdTrial.Enabled.ToString
                actClose(frm)
            End Sub)
            Using frm As New frmKaniPass
                frm.ShowDialog()
            End Using
            ' Copies the message texts that the assertions read back from dw.Messages.
            If lstMessages IsNot Nothing Then lstMessages.AddRange(dw.Messages)
        End Using
        Return strShown
    End Function

    Private Shared Function Get_Ini(ByVal strKey As String) As String
        Dim tstr As New Text.StringBuilder(256)
        ' Gives "" when the key is missing.
        GetPrivateProfileString("KaniPass", strKey, "", tstr, tstr.Capacity, Get_IniFile())
        Return tstr.ToString
    End Function

    <Fact>
    Public Sub FirstStart_RecordsTheStartDate_AndRunsInTrial()
        Reset_Ini()
        Dim strShown As String = Show_Pass(Sub(frm) frm.cmdTrial.PerformClick())
        Assert.Equal("試用期間の残りは 20 日です。|True", strShown)
        Assert.Equal(0, intUserComplet)
        ' The first start records today as StartDay in yyyyMMdd.
        Assert.Equal(Date.Today.ToString("yyyyMMdd"), Get_Ini("StartDay"))
    End Sub

    <Fact>
    Public Sub TrialEndsAfterIntFreeDay_OrWhenTheClockGoesBack()
        Reset_Ini()
        ' Started 19 days ago: 20 - 19 = 1 day left, still in trial.
        WritePrivateProfileString("KaniPass", "StartDay", Date.Today.AddDays(-19).ToString("yyyyMMdd"), Get_IniFile())
        Assert.Equal("試用期間の残りは 1 日です。|True", Show_Pass(Sub(frm) frm.cmdTrial.PerformClick()))
        Assert.Equal(0, intUserComplet)

        ' -20 gives 20 - 20 = 0, and +1, a future start, gives 21 above intFreeDay; both end the
        ' trial.
        For Each intDays As Integer In {-20, 1}
            WritePrivateProfileString("KaniPass", "StartDay", Date.Today.AddDays(intDays).ToString("yyyyMMdd"), Get_IniFile())
            Dim strShown As String = Show_Pass(Sub(frm)
                                                   ' The trial button is disabled, so PerformClick
                                                   ' raises no Click, and Close then leaves
                                                   ' intUserComplet at the -1 set by Check_KaniPass.
                                                   frm.cmdTrial.PerformClick()
                                                   frm.Close()
                                               End Sub)
            Assert.Equal("試用期間は終了しました。認証キーを入力して下さい。|False", strShown)
            Assert.Equal(-1, intUserComplet)
        Next
    End Sub

    <Fact>
    Public Sub WrongKey_IsRefusedAndNotStored_AndAStoredWrongKeyDoesNotLicense()
        Reset_Ini()
        Dim lstMessages As New List(Of String)
        Show_Pass(Sub(frm)
                      frm.txtKey.Text = "WRONG-KEY-0000"
                      ' Put_PassKey returns 1, so one error message appears and the form stays
                      ' open for the trial click that follows.
                      frm.cmdPass.PerformClick()
                      frm.cmdTrial.PerformClick()
                  End Sub, lstMessages)
        Assert.Equal({"認証キーが正しくありません。"}, lstMessages)
        Assert.Equal(0, intUserComplet)
        Assert.Equal("", Get_Ini("PassKey"))

        ' A wrong key written straight into the INI fails the hash check, so Check_KaniPass falls
        ' back to the trial recorded above and gives 0.
        WritePrivateProfileString("KaniPass", "PassKey", "WRONG-KEY-0000", Get_IniFile())
        Assert.Equal(0, Check_KaniPass())
        Assert.Equal(0, intUserComplet)
    End Sub
End Class
