' バージョンアップ確認モジュール
Module basAutoUpdate
    Public strUpdateURL As String = ""                  ' 更新情報ページの URL

    ' 機　能 :更新情報ページから最新バージョンを読み、実行中のバージョンと比べて知らせる
    '         ページには <span id="version">1.0.0</span> の形で最新バージョンを書く
    ' 返り値 :成功 0 / 確認できない -1
    Public Function Auto_Update() As Integer
        Dim strPage As String
        Dim verNew As Version
        ' The running version comes from the executing assembly, and only this value is compared
        ' with the page's version.
        Dim verNow As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Dim mtVersion As System.Text.RegularExpressions.Match

        Try
            Using wc As New System.Net.WebClient
                wc.Encoding = System.Text.Encoding.UTF8
                strPage = wc.DownloadString(strUpdateURL)
            End Using
            ' Takes the first element with id="version", allows other attributes before '>' and
            ' spaces around the number, and accepts two to four dotted numeric parts such as
            ' "1.2.3"; with no match Groups(1).Value is "", New Version throws, and the Catch
            ' returns -1.
            mtVersion = System.Text.RegularExpressions.Regex.Match(strPage, "id=""version""[^>]*>\s*([0-9]+(\.[0-9]+){1,3})\s*<")
            verNew = New Version(mtVersion.Groups(1).Value)
        Catch ex As Exception
            MessageBox.Show("バージョン情報を取得できませんでした。" & vbCrLf & strUpdateURL, "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try

        If verNew > verNow Then
            If MessageBox.Show("新しいバージョン " & verNew.ToString & " があります。(現在 " & verNow.ToString & ")" & vbCrLf & "ダウンロードページを開きますか？", _
                               "バージョンアップ確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Opens the update information page itself with the system's default handler.
                System.Diagnostics.Process.Start(strUpdateURL)
            End If
        Else
            MessageBox.Show("最新バージョン (" & verNow.ToString & ") です。", "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return 0
    End Function
End Module
