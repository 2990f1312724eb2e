''' <summary>
''' Main menu window that opens each calculation and settings form as a modal child and prepares
''' shared state when it loads. On load it runs the simple password check and may end the process.
''' It then asks for ORCA connection settings if none exist, and opens the PostgreSQL connection
''' held in basNpgsql fields. Finally it queries the department count over that connection, so these
''' steps must run in this order.
''' </summary>
Public Class frmMain

    Private Sub cmdCulc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCulc.Click
        Dim frm As New frmCalcTotal
        ' Keeping the dialog off the taskbar leaves one taskbar entry; ShowDialog blocks until the
        ' child closes, so Dispose runs only afterwards.
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub cmdCulcDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCulcDay.Click
        Dim frm As New frmCalcDay
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub cmdCulcMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCulcMonth.Click
        Dim frm As New frmCalcMonth
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub

    Private Sub cmdCulcNoCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCulcNoCode.Click
        Dim frm As New frmCalcNoCode
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    Private Sub cmdICD10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdICD10.Click

    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim intRet As Integer
            intRet = basORCA.Get_Sys_ORCA2

            ' The help menu item is enabled only when manual.pdf sits in the application folder,
            ' which is the same path the click handler opens.
            mnuHelpManual.Enabled = System.IO.File.Exists(basNetKyoutuu.Get_AppPath2() & "\manual.pdf")


            ' 簡易パスワード認証
            basKaniPass.intFreeDay = 20                         ' 20 日試用期間
            basKaniPass.strProductID1 = "Z84"                   ' 製品コード前半
            basKaniPass.strProductID2 = "3Z"                    ' 製品コード後半
            basKaniPass.intPassHoushiki = 1                     ' 認証方式 0:ファイル移動方式 1:認証キー入力方式
            basKaniPass.strMemberHP = "http://www.vendor.example/pass/member_byomei_calculation_orca.htm" ' Member HP URL
            ' The basKaniPass fields are assigned before this dialog opens, and its outcome is
            ' read back from basKaniPass.intUserComplet below.
            Dim frmPass As New frmKaniPass
            frmPass.ShowInTaskbar = False
            frmPass.ShowDialog(Me)
            frmPass.Dispose()

            '認証済みか
            Dim strCommand As String
            strCommand = basNetKyoutuu.Get_CommandLine()
            ' The trimmed command line must equal the keyword exactly; a match sets the state to
            ' 1, overriding whatever the dialog left.
            If strCommand.Length > 0 AndAlso strCommand.Trim = "Debug55" Then                  ' 認証ソフト用の起動キーワードがあれば
                basKaniPass.intUserComplet = 1
            End If
            ' -1 ends the process at once with End; 0 appends the trial label to the title; any
            ' other value, such as 1, leaves the title unchanged.
            If basKaniPass.intUserComplet = -1 Then
                ' 認証期間終了の場合
                End
            ElseIf basKaniPass.intUserComplet = 0 Then
                ' 認証期間内の場合
                Me.Text = Me.Text & " - 試用中"
            End If


            ' An empty address is taken as no settings yet, so the settings dialog runs before the
            ' connection string is built from them.
            If basORCA.strORCAIPAddress.Length = 0 Then
                MessageBox.Show("ORCAの接続設定を行って下さい。", "初回起動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                frmORCASetting2_2.ShowDialog(Me)
            End If

            basNpgsql.strNpgsqlConnection = basNpgsql.Create_Connection_Npgsql2
            basNpgsql.NpgsqlConn = New Npgsql.NpgsqlConnection(basNpgsql.strNpgsqlConnection)
            basNpgsql.NpgsqlCmd = New Npgsql.NpgsqlCommand()
            'Connectionの作成
            basNpgsql.NpgsqlConn.Open()

            ' The count is queried over the connection just opened; if any earlier step throws,
            ' this line is skipped.
            basNpgsql.intORCAKaCount = basNpgsql.ORCA_Get_Ka_Data()


        Catch ex As Exception
            ' Connection failures are recognised only by this text in the exception message, and
            ' only then is NpgsqlConnOpen set to False.
            If ex.Message.IndexOf("接続の確立に失敗") >= 0 Then
                MessageBox.Show("ORCAに接続できません。", "ORCA接続エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                basNpgsql.NpgsqlConnOpen = False
            Else
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    Private Sub mnuFileEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileEnd.Click
        Me.Close() ' 終了
    End Sub

    Private Sub mnuHelpManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpManual.Click
        ' Starts the PDF with whatever program the system associates with that file type.
        System.Diagnostics.Process.Start(basNetKyoutuu.Get_AppPath2() & "\manual.pdf")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        'バージョン情報起動
        Dim frm As New frmAbout2
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub mnuHelpVerUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpVerup.Click
        Dim intRet As Integer = 0
        ' The update URL must be set before Auto_Update runs.
        basAutoUpdate.strUpdateURL = "http://www.vendor.example/update/Byomei_Calculation_ORCA.html"
        intRet = basAutoUpdate.Auto_Update()
    End Sub

    Private Sub mnuToolOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolOption.Click

    End Sub

    Private Sub mnuToolORCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolORCA.Click
        Dim frm As New frmORCASetting2_2
        frm.ShowInTaskbar = False
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub
End Class
