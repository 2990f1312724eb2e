' ORCA データベース (PostgreSQL) 接続モジュール
Module basNpgsql
    Public strNpgsqlConnection As String = ""           ' 接続文字列
    Public NpgsqlConn As Npgsql.NpgsqlConnection
    Public NpgsqlCmd As Npgsql.NpgsqlCommand
    Public NpgsqlDataRdr As Npgsql.NpgsqlDataReader
    Public NpgsqlConnOpen As Boolean

    ' 診療科 (1 から intORCAKaCount まで)
    Public intORCAKaCount As Integer
    ''' <summary>
    ''' The arrays are 1-based from 1 to intORCAKaCount, and index 0 stays unset.
    ''' </summary>
    Public strORCAKaCode() As String
    Public strORCAKaName() As String

    ' 機　能 :basORCA の接続設定から接続文字列を作る
    Public Function Create_Connection_Npgsql2() As String
        ' Reads the basORCA fields, so Get_Sys_ORCA2 or the settings form must fill them first.
        Dim csb As New Npgsql.NpgsqlConnectionStringBuilder
        csb.Host = strORCAIPAddress
        ' CInt throws on a port that is not a number, for example "".
        csb.Port = CInt(strORCAPort)
        csb.Database = strORCADBName
        csb.Username = strORCAUser
        csb.Password = strORCAPassword
        Return csb.ConnectionString
    End Function

    ' 機　能 :SELECT 文を実行し、結果を NpgsqlDataRdr に返す
    ' 引　数 :intMode 1:参照
    ' 返り値 :成功 0 / 失敗 -1
    Public Function Execute_QueryNpgSQL(ByVal strSQL As String, ByVal intMode As Integer) As Integer
        Try
            ' 結果が空のため閉じられていない前回の DataReader を閉じる
            If NpgsqlDataRdr IsNot Nothing AndAlso Not NpgsqlDataRdr.IsClosed Then NpgsqlDataRdr.Close()
            NpgsqlDataRdr = Nothing

            ' NpgsqlCmd and NpgsqlConn must already exist and the connection must be open; the
            ' caller reads the returned reader and leaves it open.
            NpgsqlCmd.Connection = NpgsqlConn
            NpgsqlCmd.CommandText = strSQL
            NpgsqlDataRdr = NpgsqlCmd.ExecuteReader()
            Return 0
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return -1
        End Try
    End Function

    ' 機　能 :ORCA のシステム管理マスタ (管理コード 1005) から診療科を読込む
    ' 返り値 :診療科の数
    Public Function ORCA_Get_Ka_Data() As Integer
        Dim intCount As Integer = 0
        ' Passes the management code as a parameter and uses NpgsqlConn directly, so the
        ' connection must already be open.
        Dim cmd As New Npgsql.NpgsqlCommand("SELECT kbncd, kanritbl FROM tbl_syskanri WHERE kanricd = @kanricd ORDER BY kbncd", NpgsqlConn)

        cmd.Parameters.AddWithValue("kanricd", "1005")
        ' Resets both arrays on each call, so no rows gives arrays of length 1 and a return value
        ' of 0.
        ReDim strORCAKaCode(0)
        ReDim strORCAKaName(0)
        Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
            Do While rdr.Read()
                intCount += 1
                ReDim Preserve strORCAKaCode(intCount)
                ReDim Preserve strORCAKaName(intCount)
                strORCAKaCode(intCount) = rdr("kbncd").ToString.Trim
                ' 管理テーブルは診療科名から始まり、空白で区切られる
                strORCAKaName(intCount) = rdr("kanritbl").ToString.Trim.Split(" "c, "　"c)(0)
            Loop
        End Using
        ' Using closes this reader, unlike the shared NpgsqlDataRdr.
        Return intCount
    End Function
End Module
