Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' テストの共通処理: ORCA の代替データベース、INI ファイル、開いたダイアログの処理
Friend Module TestHelper
    ''' <summary>
    ''' Port of the PostgreSQL server holding orca_test, taken from ORCA_PGPORT or the default 5432.
    ''' The tests share this database, the INI file and the program's global connection, hence the
    ''' assembly-wide ban on parallel runs.
    ''' </summary>
    Friend ReadOnly strPort As String = If(Environment.GetEnvironmentVariable("ORCA_PGPORT"), "5432")

    ' INI ファイルを消し、ORCA 設定を代替データベース (orca_test) に向けて保存する
    Friend Sub Reset_Ini()
        ' Deleted first so no earlier file remains when Put_Sys_ORCA2 saves these globals; it
        ' returns 0 on success.
        IO.File.Delete(Get_IniFile())
        strORCAIPAddress = "127.0.0.1"
        strORCAPort = strPort
        strORCADBName = "orca_test"
        strORCAUser = "orca"
        strORCAPassword = "orca"
        Assert.Equal(0, Put_Sys_ORCA2())
    End Sub

    ' 代替データベースの表を空にし、2026年3月を中心にした見本を入れる
    Friend Sub Load_Data(Optional ByVal strExtraSQL As String = "")
        ' The connection string comes from the globals Reset_Ini set, so Reset_Ini must run first.
        Using conn As New Npgsql.NpgsqlConnection(Create_Connection_Npgsql2())
            conn.Open()
            ' One batch empties the three tables and reloads them. Patient rows carry code, name,
            ' date, a flag of 2, 1 or blank, and a department, with 0228 and 0401 just outside
            ' March. strExtraSQL runs last in the same command.
            Using cmd As New Npgsql.NpgsqlCommand(
                "TRUNCATE tbl_byomei, tbl_ptbyomei, tbl_syskanri;" &
                "INSERT INTO tbl_syskanri VALUES ('1005','01','内科　　ﾅｲｶ'),('1005','02','小児科　ｼｮｳﾆｶ'),('1006','99','その他');" &
                "INSERT INTO tbl_byomei VALUES ('A000001','病名A','ｱ','J06','99999999'),('B000002','病名B','ｲ','I10','99999999')," &
                "('C000003','病名C','ｳ','J45','99999999'),('D000004','廃止病名','ｴ','J20','20200101'),('0000999','未コード化傷病名','ﾐ','','99999999');" &
                "INSERT INTO tbl_ptbyomei VALUES ('A000001','病名A','20260301','2','01'),('A000001','病名A','20260302','1','01')," &
                "('A000001','病名A','20260331',' ','02'),('A000001','病名A','20260401','2','01'),('A000001','病名A','20260228','2','01')," &
                "('B000002','病名B','20260305','2','02'),('B000002','病名B','20260305','2','02'),('B000002','病名B','20260305','2','02')," &
                "('C000003','病名C','20260310','1','01'),('D000004','廃止病名','20260311','2','01')," &
                "('0000999','自由病名X','20260312','2','01'),('0000999','自由病名X','20260313','2','01')," &
                "('0000999','自由病名Y','20260314','1','02'),('0000999','頭痛,""疑い""','20260315','2','01');" & strExtraSQL, conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' プログラムの起動 (frmMain の Load) を試用で通す。ORCA 設定を求められたら代替データベースを入れる
    Friend Function Start_Main(Optional ByVal lstMessages As List(Of String) = Nothing) As frmMain
        Dim frm As New frmMain
        Using dwStart As New DialogWatcher(
            Sub(dlg)
                If TypeOf dlg Is frmKaniPass Then CType(dlg, frmKaniPass).cmdTrial.PerformClick()
                ' On a first start the settings form asks for the connection; it gets the same
                ' values Reset_Ini saves.
                If TypeOf dlg Is frmORCASetting2_2 Then
                    With CType(dlg, frmORCASetting2_2)
                        .txtIPAddress.Text = "127.0.0.1"
                        .txtPort.Text = strPort
                        .txtDBName.Text = "orca_test"
                        .txtUser.Text = "orca"
                        .txtPassword.Text = "orca"
                        .cmdOK.PerformClick()
                    End With
                End If
            End Sub)
            ' Show runs frmMain's Load, whose modal dialogs and message boxes run their own
            ' message loops, so the watcher answers them before Show returns.
            frm.Show()
            If lstMessages IsNot Nothing Then lstMessages.AddRange(dwStart.Messages)
        End Using
        Return frm
    End Function

    ' 集計画面のテストの前準備: INI と見本データを入れ、まだなら起動を通して接続する
    Friend Sub Prepare(Optional ByVal strExtraSQL As String = "")
        Reset_Ini()
        Load_Data(strExtraSQL)
        ' Starts the program only without an open connection, so a test that closed it still gets
        ' one; the main form is closed at once.
        If NpgsqlConn Is Nothing OrElse NpgsqlConn.State <> ConnectionState.Open Then Start_Main().Close()
    End Sub

    ' 集計画面を開いて集計日の範囲を入れる
    Friend Sub Set_Range(ByVal frm As Form, ByVal dtFrom As Date, ByVal dtTo As Date)
        ' Shown first so the form's Load has run before the dates are set; Find searches child
        ' controls, and index 0 throws if the name is absent.
        frm.Show()
        CType(frm.Controls.Find("txtDay1", True)(0), DateTimePicker).Value = dtFrom
        CType(frm.Controls.Find("txtDay2", True)(0), DateTimePicker).Value = dtTo
    End Sub

    ' 画面のボタンを押す
    Friend Sub Click(ByVal frm As Form, ByVal strButton As String)
        CType(frm.Controls.Find(strButton, True)(0), Button).PerformClick()
    End Sub

    ' 保存先の指定ダイアログにファイル名を入れて保存を押す
    Friend Sub Save_As(ByVal dlg As Form, ByVal strFile As String)
        ' The file-name box is found as the combo whose text ends in .csv, and its text is
        ' replaced with the full path.
        dlg.Controls.OfType(Of ComboBox).First(Function(cmb) cmb.Text.EndsWith(".csv")).Text = strFile
        CType(dlg.AcceptButton, Button).PerformClick()
    End Sub

    ' グリッドの各行を "|" でつないだ文字列にする
    Friend Function Grid_Rows(ByVal dgv As DataGridView) As List(Of String)
        ' Convert.ToString turns a null cell into an empty string, so an empty ICD10 shows as two
        ' adjacent bars.
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(row) String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))).ToList()
    End Function
End Module

' テスト中に開いたメッセージボックスの本文を記録して閉じ、モーダルのフォームは渡された処理に回す
Friend Class DialogWatcher
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread whenever a message loop runs, including inside
    ''' modal dialogs, so the tests can stay synchronous.
    ''' </summary>
    Private WithEvents tmrWatch As New Timer With {.Interval = 100}
    Private ReadOnly actDialog As Action(Of Form)
    ''' <summary>
    ''' Each form is handled once, even though it may stay in OpenForms for several ticks.
    ''' </summary>
    Private ReadOnly setSeen As New HashSet(Of Form)
    Friend ReadOnly Messages As New List(Of String)

    Friend Sub New(Optional ByVal act As Action(Of Form) = Nothing)
        actDialog = act
        tmrWatch.Start()
    End Sub

    Private Sub tmrWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrWatch.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frm.GetType().Name = "MessageBoxForm" Then
                If setSeen.Add(frm) Then
                    ' The text is read by reflection from a private msgbox_text field of
                    ' MessageBoxForm.
                    Messages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                    frm.Close()
                End If
            ElseIf frm.Modal AndAlso frm.Visible AndAlso actDialog IsNot Nothing AndAlso setSeen.Add(frm) Then
                ' Tick の外で動かし、その中で開くメッセージボックスも次の Tick で閉じられるようにする
                frm.BeginInvoke(actDialog, frm)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrWatch.Dispose()
    End Sub
End Class
