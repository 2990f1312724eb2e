' 簡易パスワード認証モジュール
Module basKaniPass
    Public intFreeDay As Integer                        ' 試用日数
    Public strProductID1 As String = ""                 ' 製品コード前半
    Public strProductID2 As String = ""                 ' 製品コード後半
    Public intPassHoushiki As Integer                   ' 認証方式 0:ファイル移動方式 1:認証キー入力方式
    Public strMemberHP As String = ""                   ' 認証キーを取得するメンバー HP
    ''' <summary>
    ''' The initial -1 means the state reads as "trial ended" until Check_KaniPass or Put_PassKey
    ''' sets it.
    ''' </summary>
    Public intUserComplet As Integer = -1               ' 認証結果 -1:試用期間終了 0:試用中 1:認証済
    Public intZanDay As Integer                         ' 試用期間の残り日数

    ' 認証キーの SHA-256 (製品コード前半・キー・製品コード後半を連結して求める)
    ' キーはメンバー HP で発行し、このプログラムには持たない
    Private Const strKeyHash As String = "a3610abb79006bb61adab18c091c7320edac9e6d28257a463ebcfa6a1f00107c"
    ''' <summary>
    ''' INI section, in the file from Get_IniFile, that holds PassKey and StartDay.
    ''' </summary>
    Private Const strSection As String = "KaniPass"

    ' 機　能 :認証キーが正しいか調べる
    Private Function Check_Key(ByVal strKey As String) As Boolean
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            ' The hash input is strProductID1, the trimmed key and strProductID2 in UTF-8, so
            ' surrounding spaces in the entered key do not matter and both product codes must be
            ' set before any check.
            Dim bytHash As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(strProductID1 & strKey.Trim & strProductID2))
            ' Compares 64 lowercase hex digits with the constant, case-sensitively.
            Return String.Concat(bytHash.Select(Function(b) b.ToString("x2"))) = strKeyHash
        End Using
    End Function

    ' 機　能 :認証状態を intUserComplet に求める。初回起動時は試用開始日を記録する
    ' 返り値 :成功 0
    Public Function Check_KaniPass() As Integer
        Dim tstr As New System.Text.StringBuilder(256)
        Dim strIni As String = Get_IniFile()
        Dim dtStart As Date

        ' 保存済みの認証キー
        GetPrivateProfileString(strSection, "PassKey", "", tstr, tstr.Capacity, strIni)
        ' A stored key is checked again on every start, so a stored key that fails the hash falls
        ' through to the trial check below.
        If tstr.Length > 0 AndAlso Check_Key(tstr.ToString) Then
            intUserComplet = 1
            Return 0
        End If

        ' 試用開始日 (記録できなければ試用させない)
        GetPrivateProfileString(strSection, "StartDay", "", tstr, tstr.Capacity, strIni)
        If tstr.Length = 0 Then
            tstr.Append(Date.Today.ToString("yyyyMMdd"))
            ' If the write fails, clearing the buffer makes the parse below fail, so dtStart
            ' becomes Date.MinValue and the remaining days go far below zero.
            If WritePrivateProfileString(strSection, "StartDay", tstr.ToString, strIni) = 0 Then tstr.Length = 0
        End If
        If Not Date.TryParseExact(tstr.ToString, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtStart) Then dtStart = Date.MinValue

        ' Example with intFreeDay 20: started 19 days ago gives 20 - 19 = 1 day left; 20 days ago
        ' gives 0, so the trial ends; a start date one day ahead gives 21, above intFreeDay, so it
        ' also ends.
        intZanDay = intFreeDay - CInt(DateDiff(DateInterval.Day, dtStart, Date.Today))
        ' 試用日数を過ぎたか、時計が試用開始日より前に戻されていれば終了
        If intZanDay > 0 AndAlso intZanDay <= intFreeDay Then
            intUserComplet = 0
        Else
            intUserComplet = -1
        End If
        Return 0
    End Function

    ' 機　能 :認証キーを確かめ、正しければ保存する
    ' 返り値 :成功 0 / キーが正しくない 1 / 保存できない -1
    Public Function Put_PassKey(ByVal strKey As String) As Integer
        If Not Check_Key(strKey) Then Return 1
        ' A failed write returns -1 and leaves intUserComplet unchanged; only the trimmed key is
        ' stored.
        If WritePrivateProfileString(strSection, "PassKey", strKey.Trim, Get_IniFile()) = 0 Then Return -1
        intUserComplet = 1
        Return 0
    End Function
End Module
