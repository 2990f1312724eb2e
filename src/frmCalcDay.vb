''' <summary>
''' Monthly per-day tally of disease-name records, shown in a grid and optionally saved as CSV.
''' cmdStart_Click first rebuilds the grid columns with Set_Grid, then builds one PostgreSQL query
''' and passes it to Set_Data, which fills one grid row per result row. Both methods derive the day
''' count from txtDay1 the same way, so the day columns in the grid and the A1..An query columns
''' line up. frmCalcDay_Load fills the department and ICD10 combo boxes that cmdStart_Click parses
''' back into filter codes.
''' </summary>
Public Class frmCalcDay
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut.Click
        Dim intRtn As Integer
        Dim strSAVE_FILE As String
        ' An empty grid is taken to mean no tally has been run yet, so there is nothing to export.
        If dgvData.Rows.Count = 0 Then
            MessageBox.Show("集計実行後にCSV出力を実行して下さい。", "指定エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        strSAVE_FILE = Save_FileName("日毎病名集計" + Date.Now.ToString("yyyyMMdd-HHmmss") + ".csv", _
                                      Get_AppPath2(), _
                                      "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*", _
                                       "保存先の指定")
        ' An empty path is treated as the user cancelling the save dialog.
        If strSAVE_FILE.Length = 0 Then
            MessageBox.Show("ファイル指定が必要です。", "ファイル名未指定", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' 削除しない場合は出力しない
        If System.IO.File.Exists(strSAVE_FILE) = True Then
            If MessageBox.Show("同一名のファイルがあります。削除後に実施しますか？", "削除確認", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The existing file is removed first, so DGV2CSV always writes to a fresh path;
                ' answering No leaves the file untouched and exports nothing.
                System.IO.File.Delete(strSAVE_FILE)
            Else
                Exit Sub
            End If
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' DGV2CSV reports success with 0; any other value shows the failure message.
        intRtn = DGV2CSV(dgvData, strSAVE_FILE)
        Cursor.Current = Cursors.Default
        If intRtn = 0 Then
            MessageBox.Show(strSAVE_FILE + "で出力しました。", "CSVファイル出力", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("CSVファイルに失敗しました。", "エラー発生", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click

    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim intRtn As Integer
        Dim strKa() As String
        Dim strICD10() As String
        Dim strSQL As String
        Dim strTable As String
        Dim strGroupBy As String
        Dim strWhere As String
        Dim strOrder As String
        Dim strDay1 As String
        Dim intCount1 As Integer
        Dim intCount2 As Integer
        Dim strDay2 As String
        Dim strDay3 As String
        Dim strDay4 As String

        strSQL = "SELECT tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1, Count(tbl_ptbyomei.sryymd) AS byo_count"
        strTable = " FROM tbl_ptbyomei INNER JOIN tbl_byomei ON tbl_ptbyomei.khnbyomeicd = tbl_byomei.byomeicd"
        strGroupBy = " GROUP BY tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1"
        strOrder = ""
        intCount1 = 0
        strDay1 = ""
        strDay2 = ""
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' The grid is rebuilt before querying, so a failed query still leaves empty headers
            ' for the newly chosen month.
            intRtn = Set_Grid()

            strDay1 = txtDay1.Value.ToString("yyyy/MM/01")
            strDay2 = Get_GetumatuDay(txtDay1.Value)
            '指定月の日数の算出
            intCount1 = DateDiff("d", strDay1, strDay2) + 1
            strDay3 = strDay1.Replace("/", "")
            strDay4 = strDay2.Replace("/", "")
            ' sryymd is compared as an 8-character yyyyMMdd string, so the slashes are stripped
            ' from both bounds to keep the text range matching the date range.
            strWhere = " WHERE (tbl_ptbyomei.sryymd>='" + strDay3 + "' And tbl_ptbyomei.sryymd<='" + strDay4 + "')"
            strWhere = strWhere + " AND tbl_byomei.haisiymd='99999999'"

            ' With no selection, or any text other than the two options, no nyugaikbn filter is
            ' added; each option also accepts a blank code.
            If cmbGainyu.Text.Length > 0 Then
                If cmbGainyu.Text = "外来のみ" Then
                    strWhere = strWhere + " AND (tbl_ptbyomei.nyugaikbn='2' or tbl_ptbyomei.nyugaikbn=' ')"
                ElseIf cmbGainyu.Text = "入院のみ" Then
                    strWhere = strWhere + " AND (tbl_ptbyomei.nyugaikbn='1' or tbl_ptbyomei.nyugaikbn=' ')"
                End If
            End If
            If cmbKa.Text.Length > 0 Then
                ' Items are stored as "code-name" by frmCalcDay_Load, so the part before the first
                ' hyphen is the department code; single quotes are doubled for the SQL literal.
                strKa = cmbKa.Text.Split("-")
                strWhere = strWhere + " AND tbl_ptbyomei.sryka='" + strKa(0).Replace("'", "''") + "'"
            End If
            If cmbICD10.Text.Length > 0 Then
                strICD10 = cmbICD10.Text.Split("-")
                ' The prefix length comes from the chosen code, making this a prefix match: a code
                ' of length 2 compares substr(icd10_1,1,2) against it.
                intCount2 = strICD10(0).Length

                strWhere = strWhere + " AND substr(tbl_byomei.icd10_1,1," + intCount2.ToString + ") ='" + strICD10(0).Replace("'", "''") + "'"

            End If
            ' If no sort option is checked, strOrder stays empty and the query has no ORDER BY.
            If optSort1.Checked = True Then
                strOrder = " ORDER BY tbl_byomei.byomeikana"
            ElseIf optSort2.Checked = True Then
                strOrder = " ORDER BY Count(tbl_ptbyomei.sryymd) DESC,tbl_byomei.byomeikana"
            ElseIf optSort3.Checked = True Then
                strOrder = " ORDER BY tbl_byomei.icd10_1,tbl_byomei.byomeikana"
            End If

            strDay2 = txtDay1.Value.ToString("yyyyMM")
            ' One pivot column per day, named A1..An: for day 5 the condition is sryymd equal to
            ' yyyyMM followed by "05", counting 1 per matching record in the group. Set_Data reads
            ' these same names.
            For intCount2 = 1 To intCount1
                strDay3 = "sum(case when sryymd='" + strDay2 + intCount2.ToString("00") + "' then 1 else 0 end) as A" + intCount2.ToString
                strSQL = strSQL + "," + strDay3
            Next
            strSQL = strSQL + strTable + strWhere + strGroupBy + strOrder

            intRtn = Set_Data(strSQL)
        Catch ex As Exception
            intRtn = -1
            Debug.Print(ex.Message)
        End Try

        Cursor.Current = Cursors.Default
        ' Any nonzero result, whether from an exception here or a code returned by Set_Data, shows
        ' one generic failure message.
        If intRtn <> 0 Then MessageBox.Show("集計に失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)

    End Sub

    Private Sub frmCalcDay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRtn As Integer

        Me.Icon = frmMain.Icon

        ' The start picker defaults to the 1st of the current month, and txtDay2 to that month's
        ' end.
        txtDay1.Value = Date.Now.ToString("yyyy/MM/01")
        txtDay2.Value = Get_GetumatuDay(txtDay1.Value)

        If intORCAKaCount > 0 Then
            ' The department arrays are read from index 1 up to intORCAKaCount.
            For intCount = 1 To intORCAKaCount
                cmbKa.Items.Add(strORCAKaCode(intCount) + "-" + strORCAKaName(intCount))
            Next
            Application.DoEvents()
        End If
        intRtn = Set_icd10()

    End Sub
    Private Function Set_Data(ByVal strWWSQL As String) As Integer
        Dim intRtn As Integer = -1
        Dim intRow As Integer
        Dim intCount As Integer = 0
        Dim intCount2 As Integer = 0
        Dim intCount3 As Integer = 0
        Dim strDay2 As String
        Dim strDay3 As String
        Dim strField As String

        Try
            Cursor.Current = Cursors.WaitCursor

            ' Execute_QueryNpgSQL's nonzero result is returned unchanged; on success, rows are
            ' read through the shared NpgsqlDataRdr.
            intRtn = Execute_QueryNpgSQL(strWWSQL, 1)
            If intRtn <> 0 Then Exit Try

            ' No rows is not an error: the jump to SUB_EXIT returns 0 and leaves the grid with
            ' headers only.
            If NpgsqlDataRdr Is Nothing OrElse Not NpgsqlDataRdr.HasRows Then
                GoTo SUB_EXIT
            End If

            '指定月の初日
            strDay2 = txtDay1.Value.ToString("yyyy/MM/01")
            '指定月の最終日
            strDay3 = Get_GetumatuDay(txtDay1.Value)
            '指定月の日数の算出
            intCount3 = DateDiff("d", strDay2, strDay3) + 1

            intRow = -1
            intCount = 0
            ' The grid is hidden while rows are added, and shown again here or in the Catch block.
            dgvData.Visible = False

            Do While NpgsqlDataRdr.Read
                intRow = intRow + 1
                dgvData.Rows.Add()
                dgvData.Rows(intRow).Cells(0).Value = NpgsqlDataRdr("byomeicd").ToString.Trim
                dgvData.Rows(intRow).Cells(1).Value = NpgsqlDataRdr("byomei").ToString.Trim
                dgvData.Rows(intRow).Cells(2).Value = NpgsqlDataRdr("byo_count").ToString.Trim
                ' Day values go into columns 3 onward, matching the header order built by
                ' Set_Grid.
                For intCount2 = 1 To intCount3
                    strField = "A" + intCount2.ToString
                    dgvData.Rows(intRow).Cells(2 + intCount2).Value = NpgsqlDataRdr(strField).ToString.Trim
                Next
                ' After the For loop, intCount2 is one past the day count, so for a 30-day month
                ' icd10_1 lands in column 33 and byomeikana in 34, the last two columns from
                ' Set_Grid.
                dgvData.Rows(intRow).Cells(2 + intCount2).Value = NpgsqlDataRdr("icd10_1").ToString.Trim
                intCount2 = intCount2 + 1
                dgvData.Rows(intRow).Cells(2 + intCount2).Value = NpgsqlDataRdr("byomeikana").ToString.Trim
                intCount = intCount + 1
                Application.DoEvents()
            Loop
            dgvData.Visible = True

            NpgsqlDataRdr.Close()

SUB_EXIT:
            intRtn = 0
        Catch ex As Exception
            dgvData.Visible = True
            intRtn = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
        Return intRtn

    End Function
    Private Function Set_Grid() As Integer
        Dim intRtn As Integer = -1
        Dim intCount1 As Integer
        Dim intCount2 As Integer
        Dim strDay1 As String
        Dim strDay2 As String
        Dim strDay3 As String = ""

        Try
            Cursor.Current = Cursors.WaitCursor
            '指定月の初日
            strDay1 = txtDay1.Value.ToString("yyyy/MM/01")
            '指定月の最終日
            strDay2 = Get_GetumatuDay(txtDay1.Value)
            '指定月の日数の算出
            intCount2 = DateDiff("d", strDay1, strDay2) + 1

            With dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    ' The count is fixed when the loop starts and row 0 is removed each time, so
                    ' every row goes however the indexes shift; columns are cleared the same way.
                    For intCount1 = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If
                If .ColumnCount > 0 Then
                    For intCount1 = 1 To .ColumnCount
                        .Columns.RemoveAt(0)
                    Next
                End If
                .Visible = True
            End With

            With dgvData
                .Visible = False
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' The first three columns hold code, name and total; the total column and the day
                ' columns are right-aligned as numbers.
                .Columns.Add("column1", "病名CD")
                .Columns(0).HeaderText = "病名CD"
                .Columns(0).Width = 100
                .Columns.Add("column2", "傷病名")
                .Columns(1).HeaderText = "傷病名"
                .Columns(1).Width = 300
                .Columns.Add("column3", "件数")
                .Columns(2).HeaderText = "件数"
                .Columns(2).Width = 100
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                For intCount1 = 1 To intCount2
                    ' Headers read "MM/dd", for example "MM/05" for day 5, using the month of
                    ' txtDay1.
                    strDay3 = txtDay1.Value.ToString("MM/") + intCount1.ToString("00")
                    .Columns.Add("column" + (intCount1 + 2).ToString, strDay3)
                    .Columns(2 + intCount1).HeaderText = strDay3
                    .Columns(2 + intCount1).Width = 50
                    .Columns(2 + intCount1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Next
                ' The loop leaves intCount1 at the day count plus 1, so the icd10 column follows
                ' the last day directly, and the kana column comes after it.
                .Columns.Add("column" + (intCount1 + 2).ToString, "icd10")
                .Columns(2 + intCount1).HeaderText = "icd10"
                .Columns(2 + intCount1).Width = 80
                intCount1 = intCount1 + 1
                .Columns.Add("column" + (intCount1 + 2).ToString, "カナ")
                .Columns(2 + intCount1).HeaderText = "カナ"
                .Columns(2 + intCount1).Width = 260
                ' Freezing column 1 keeps the code and name visible while scrolling across the day
                ' columns.
                .Columns(1).Frozen = True
            End With

            dgvData.Visible = True
            Cursor.Current = Cursors.Default
            intRtn = 0
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn

    End Function
    Private Function Set_icd10() As Integer
        Dim strFILENAME As String = ""
        Dim txtReader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Dim strDATA() As String

        Try
            ' icd.dat is read from the application folder as Shift_JIS comma-separated text; each
            ' line's first two fields become one "code-name" item.
            strFILENAME = Get_AppPath2() + "\icd.dat"

            txtReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFILENAME, System.Text.Encoding.GetEncoding("Shift_JIS"))
            txtReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            '区切り文字はカンマ
            txtReader.SetDelimiters(",")
            cmbICD10.Items.Clear()
            Do Until txtReader.EndOfData
                strDATA = txtReader.ReadFields()
                ' A line with fewer than two fields raises an exception, which returns 1 and keeps
                ' only the items added so far.
                cmbICD10.Items.Add((strDATA(0)) + "-" + strDATA(1))
                Application.DoEvents()
            Loop

        Catch ex As Exception
            Return 1
        Finally
            ' The Finally block closes the parser on both success and failure; the caller in
            ' frmCalcDay_Load does not check the return value.
            If txtReader IsNot Nothing Then txtReader.Close()
        End Try

        Return 0
    End Function
End Class
