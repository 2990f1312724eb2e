' 起動: 試用の認証、初回の ORCA 設定、接続、診療科の読込 (frmMain の Load)
Public Class StartTests
    <Fact>
    Public Sub FirstStartAsksForSettings_ThenConnectsAndLoadsDepartments_NextStartReadsThem()
        Dim lstMessages As New List(Of String)
        ' Reset_Ini saves the settings Load_Data needs to reach orca_test; deleting the INI and
        ' clearing the address afterwards then makes this start look like a first one.
        Reset_Ini()
        Load_Data()
        IO.File.Delete(Get_IniFile())
        strORCAIPAddress = ""

        Dim frm As frmMain = Start_Main(lstMessages)
        Assert.Equal({"ORCAの接続設定を行って下さい。"}, lstMessages)
        Assert.Equal("傷病名発生日集計　ORCA版 - 試用中", frm.Text)
        Assert.Equal(ConnectionState.Open, NpgsqlConn.State)
        Assert.Equal(2, intORCAKaCount)
        ' The arrays are read from index 1 and only the two 1005 rows count; the names stop before
        ' the full-width spaces stored in tbl_syskanri.
        Assert.Equal({"01", "02"}, strORCAKaCode.Skip(1))
        Assert.Equal({"内科", "小児科"}, strORCAKaName.Skip(1))
        frm.Close()

        ' 次の起動では設定を INI から読み、問い合わせない
        lstMessages.Clear()
        strORCAIPAddress = ""
        strORCADBName = ""
        frm = Start_Main(lstMessages)
        Assert.Empty(lstMessages)
        Assert.Equal("127.0.0.1", strORCAIPAddress)
        Assert.Equal("orca_test", strORCADBName)
        Assert.Equal(ConnectionState.Open, NpgsqlConn.State)
        frm.Close()
    End Sub
End Class
