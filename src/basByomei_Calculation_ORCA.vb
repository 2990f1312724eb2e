' Reads program options from an ini file named after the executable in the application folder into
' public module fields. Get_Sys must run before strProgram1 and strSleepTime hold ini values.
Imports System.Text
Imports Npgsql
Imports VBReport.XlsReportCtrl

Module basByomei_Calculation_ORCA
    Public strByomeiNoCode As String = "0000999"
    Public strProgram1 As String = ""                   ' Option の Program1
    ''' <summary>
    ''' Stored as text; "10" is both the starting value and Get_Sys's fallback when SleepTime is
    ''' absent.
    ''' </summary>
    Public strSleepTime As String = "10"                ' タイマーの時間

	' 機　能 :ORCAの初期設定値を読込む
	Public Function Get_Sys() As Integer
		Dim tstr As System.Text.StringBuilder
		Dim iRet As Integer = 0
		Dim sIniPath As String

		tstr = New System.Text.StringBuilder()
		tstr.Capacity = 256

		sIniPath = Byomei_Calculation_ORCA.basNetKyoutuu.Get_AppPath2
		' Adding the backslash only when missing gives exactly one separator, whether the folder
		' path ends in one or not.
		If sIniPath.EndsWith("\") = False Then sIniPath &= "\"
		sIniPath &= Byomei_Calculation_ORCA.basNetKyoutuu.Get_AppExeName2 & ".ini"

        iRet = Byomei_Calculation_ORCA.basNetKyoutuu.GetPrivateProfileString("Option", "Program1", "", tstr, tstr.Capacity, sIniPath)
        strProgram1 = tstr.ToString
        'タイマーの時間
        iRet = Byomei_Calculation_ORCA.basNetKyoutuu.GetPrivateProfileString("Option", "SleepTime", "10", tstr, tstr.Capacity, sIniPath)
        strSleepTime = tstr.ToString
        Return 0

	End Function

	Public Function Put_Sys() As Integer
		Dim sIniPath As String

        Put_Sys = 0

		sIniPath = Byomei_Calculation_ORCA.basNetKyoutuu.Get_AppPath2
		If sIniPath.EndsWith("\") = False Then sIniPath &= "\"
		sIniPath &= Byomei_Calculation_ORCA.basNetKyoutuu.Get_AppExeName2 & ".ini"

	End Function

End Module
