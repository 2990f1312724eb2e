' バージョンアップ確認: 127.0.0.1 でテスト自身が出す更新情報ページと実行中のバージョンを比べる
Public Class AutoUpdateTests
    <Fact>
    Public Sub AutoUpdate_ReportsNewerOrNewest_AndAPageThatCannotBeRead()
        Dim strVersion As String = ""
        Dim lsn As New Net.HttpListener
        ' Next's upper bound is exclusive, so the port is from 20000 to 39999.
        Dim intPort As Integer = New Random().Next(20000, 40000)
        lsn.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
        lsn.Start()
        ' Answers every request with the same page built from the current strVersion; after
        ' lsn.Stop, GetContext throws and the empty Catch ends the loop.
        Dim thServe As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim ctx As Net.HttpListenerContext = lsn.GetContext()
                        Dim bytPage As Byte() = Text.Encoding.UTF8.GetBytes("<html><body><p>最新バージョン: <span id=""version"">" & strVersion & "</span></p></body></html>")
                        ctx.Response.OutputStream.Write(bytPage, 0, bytPage.Length)
                        ctx.Response.Close()
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        ' As a background thread it does not keep the test process alive.
        thServe.IsBackground = True
        thServe.Start()

        Dim strRunning As String = GetType(frmMain).Assembly.GetName().Version.ToString
        strUpdateURL = "http://127.0.0.1:" & intPort & "/Byomei_Calculation_ORCA.html"
        Using dw As New DialogWatcher
            strVersion = "99.0.1"
            ' 99.0.1 is expected to be newer than the running version, giving the update prompt.
            Assert.Equal(0, Auto_Update())
            strVersion = strRunning
            ' A page that carries the running version must produce the "latest" message.
            Assert.Equal(0, Auto_Update())
            lsn.Stop()
            ' After the listener stops the download fails, so the Catch path returns -1.
            Assert.NotEqual(0, Auto_Update())
            ' One message per call, in call order.
            Assert.Equal(3, dw.Messages.Count)
            Assert.StartsWith("新しいバージョン 99.0.1 があります。", dw.Messages(0))
            Assert.Equal("最新バージョン (" & strRunning & ") です。", dw.Messages(1))
            Assert.StartsWith("バージョン情報を取得できませんでした。", dw.Messages(2))
        End Using
    End Sub
End Class
