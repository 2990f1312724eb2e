' ORCA 接続設定モジュール
Module basORCA
    Public strORCAIPAddress As String = ""              ' ORCA サーバーのアドレス
    ''' <summary>
    ''' Kept as a string and converted with CInt only when Create_Connection_Npgsql2 builds the
    ''' connection string.
    ''' </summary>
    Public strORCAPort As String = "5432"               ' ポート
    Public strORCADBName As String = "orca"             ' データベース名
    Public strORCAUser As String = "orca"               ' ユーザー
    Public strORCAPassword As String = ""               ' パスワード

    ''' <summary>
    ''' Section in the INI file returned by Get_IniFile.
    ''' </summary>
    Private Const strSection As String = "ORCA"

    ' 機　能 :ORCA の接続設定を INI ファイルから読込む
    Public Function Get_Sys_ORCA2() As Integer
        ' One buffer is reused because GetPrivateProfileString clears it first; values longer than
        ' 255 characters are cut.
        Dim tstr As New System.Text.StringBuilder(256)
        Dim strIni As String = Get_IniFile()

        ' Missing keys fall back to the same values as the field initializers.
        GetPrivateProfileString(strSection, "IPAddress", "", tstr, tstr.Capacity, strIni)
        strORCAIPAddress = tstr.ToString
        GetPrivateProfileString(strSection, "Port", "5432", tstr, tstr.Capacity, strIni)
        strORCAPort = tstr.ToString
        GetPrivateProfileString(strSection, "DBName", "orca", tstr, tstr.Capacity, strIni)
        strORCADBName = tstr.ToString
        GetPrivateProfileString(strSection, "User", "orca", tstr, tstr.Capacity, strIni)
        strORCAUser = tstr.ToString
        GetPrivateProfileString(strSection, "Password", "", tstr, tstr.Capacity, strIni)
        strORCAPassword = tstr.ToString
        ' Always returns 0; a missing file gives the defaults.
        Return 0
    End Function

    ' 機　能 :ORCA の接続設定を INI ファイルへ書込む
    ' 返り値 :成功 0 / 失敗 -1
    Public Function Put_Sys_ORCA2() As Integer
        Dim strIni As String = Get_IniFile()
        ' The writer returns 1 or 0, so a bitwise And stays 1 only if every write succeeded. And
        ' does not short-circuit, so all five writes are attempted even after one fails.
        Dim intOK As Integer = 1

        intOK = intOK And WritePrivateProfileString(strSection, "IPAddress", strORCAIPAddress, strIni)
        intOK = intOK And WritePrivateProfileString(strSection, "Port", strORCAPort, strIni)
        intOK = intOK And WritePrivateProfileString(strSection, "DBName", strORCADBName, strIni)
        intOK = intOK And WritePrivateProfileString(strSection, "User", strORCAUser, strIni)
        intOK = intOK And WritePrivateProfileString(strSection, "Password", strORCAPassword, strIni)
        Return If(intOK = 1, 0, -1)
    End Function
End Module
