''' <summary>
''' Counts diagnosis records per disease code over a chosen span of months, shows one row per
''' disease in dgvData, and can export that grid to CSV. On load the form presets a twelve-month
''' range and fills the department and ICD10 filter lists, the ICD10 list coming from icd.dat.
''' cmdStart_Click first rebuilds the grid columns through Set_Grid, then builds one SQL statement
''' with a total count plus one A1…An column per month, and hands it to Set_Data, which fills rows
''' from the shared NpgsqlDataRdr. The month count is recomputed from the same two pickers in all
''' three places, and the column order Set_Grid creates must match the cell indexes Set_Data writes.
''' </summary>
Public Class frmCalcMonth

    '終了ボタン
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    'CSV出力
    Private Sub cmdOut_Click(sender As Object, e As EventArgs) Handles cmdOut.Click
        Dim intRtn As Integer
        Dim strFileName As String
        '一覧チェック
        If dgvData.Rows.Count = 0 Then
            ' The check is on rows, so an aggregation that returned no rows also blocks export,
            ' not only a form where aggregation was never run.
            MessageBox.Show("集計実行後にCSV出力を実行して下さい。", "指定エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' The default file name carries a timestamp to the second, so repeated exports
            ' normally get distinct names; an empty result from Save_FileName is treated as no
            ' file chosen.
            strFileName = Save_FileName("月別病名集計" & Date.Now.ToString("yyyyMMdd-HHmmss") & ".csv", Get_AppPath2(), "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*", "保存先の指定")
            If strFileName.Length = 0 Then
                MessageBox.Show("ファイル指定が必要です。", "ファイル名未指定", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            '存在すればファイル削除
            If System.IO.File.Exists(strFileName) Then
                ' 削除しない場合は出力しない
                If MessageBox.Show("同一名のファイルがあります。削除後に実施しますか？", "削除確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' The existing file is deleted before writing; if the user declines, the
                    ' export is abandoned and nothing is written.
                    IO.File.Delete(strFileName)
                Else
                    Exit Sub
                End If
            End If
            Cursor.Current = Cursors.WaitCursor
            ' DGV2CSV's result is read as a status code, where 0 is the only value reported as
            ' success.
            intRtn = DGV2CSV(Me.dgvData, strFileName)
            Cursor.Current = Cursors.Default
            If intRtn = 0 Then
                Call MessageBox.Show(strFileName & "で出力しました。", "CSVファイル出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Call MessageBox.Show("CSVファイルに失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    '印刷
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click

    End Sub

    '集計実行
    '集計データを抽出してデータグリッドに表示する
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        Dim intRtn As Integer
        Dim ArrKa() As String
        Dim ArrICD10() As String
        Dim intICD10 As Integer
        Dim strDay1 As String
        Dim strDay2 As String
        Dim strWork1 As String
        Dim dtWork2 As Date
        '集計用SQL
        Dim strSQL0 As String = "SELECT tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1, Count(tbl_ptbyomei.sryymd) AS byo_count"
        Dim strSQL1 As String = " FROM tbl_ptbyomei INNER JOIN tbl_byomei ON tbl_ptbyomei.khnbyomeicd = tbl_byomei.byomeicd"
        Dim strSQL2 As String = " GROUP BY tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1"
        Dim strWhere As String = ""
        Dim strOrderBy As String = ""
        Dim strCntStart As String
        Dim strCntEnd As String
        Dim intMonthCnt As Integer = 0
        Dim intMonth As Integer
        strDay1 = ""
        strDay2 = ""

        Cursor.Current = Cursors.WaitCursor
        Try

            intRtn = Set_Grid()

            ' Both picker values are forced to the first of their month, so the day chosen in
            ' either picker never affects the range.
            strDay1 = txtDay1.Value.ToString("yyyy/MM/01")
            strDay2 = txtDay2.Value.ToString("yyyy/MM/01")

            '月数の集計
            intMonthCnt = DateDiff("m", strDay1, strDay2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
            ' sryymd is compared as text, so these bounds are 8-digit yyyyMMdd strings, whose text
            ' order matches date order; the upper bound is what Get_GetumatuDay returns for the
            ' last month, with slashes removed.
            strCntStart = strDay1.Replace("/", "")
            strCntEnd = Get_GetumatuDay(strDay2).Replace("/", "")

            '期間指定
            strWhere = " WHERE (tbl_ptbyomei.sryymd>='" & strCntStart & "' And tbl_ptbyomei.sryymd<='" & strCntEnd & "')"
            strWhere = strWhere & " AND tbl_byomei.haisiymd='99999999'"

            '外来入院指定
            If cmbGainyu.Text.Length > 0 Then
                If cmbGainyu.Text = "外来のみ" Then
                    ' Rows whose nyugaikbn is a single space pass both the outpatient and the
                    ' inpatient filter; any other combo text adds no condition.
                    strWhere = strWhere & " AND (tbl_ptbyomei.nyugaikbn='2' or tbl_ptbyomei.nyugaikbn=' ')"
                ElseIf cmbGainyu.Text = "入院のみ" Then
                    strWhere = strWhere & " AND (tbl_ptbyomei.nyugaikbn='1' or tbl_ptbyomei.nyugaikbn=' ')"
                End If
            End If
            '診療科
            If cmbKa.Text.Length > 0 Then
                ' Items are built on load as "code-name", so only the text before the first hyphen
                ' is matched; typed text without a hyphen is used whole, with quotes doubled.
                ArrKa = cmbKa.Text.Split("-"c)
                strWhere = strWhere & " AND tbl_ptbyomei.sryka='" & ArrKa(0).Replace("'", "''") & "'"
            End If
            'ICD10 から 指定
            If cmbICD10.Text.Length > 0 Then
                ' The ICD10 filter is a prefix match whose length follows the chosen code, so an
                ' item starting "J1-" becomes substr(icd10_1,1,2)='J1' and matches every code
                ' beginning with J1.
                ArrICD10 = cmbICD10.Text.Split("-"c)
                intICD10 = ArrICD10(0).Length
                strWhere = strWhere & " AND substr(tbl_byomei.icd10_1,1," & intICD10.ToString & ") ='" & ArrICD10(0).Replace("'", "''") & "'"
            End If
            ' If no sort option is checked, no ORDER BY is added and row order is left to the
            ' database.
            If optSort1.Checked Then
                strOrderBy = " ORDER BY tbl_byomei.byomeikana"
            ElseIf optSort2.Checked Then
                ' Sorting by count puts the most frequent diseases first, and kana breaks ties.
                strOrderBy = " ORDER BY Count(tbl_ptbyomei.sryymd) DESC,tbl_byomei.byomeikana"
            ElseIf optSort3.Checked Then
                strOrderBy = " ORDER BY tbl_byomei.icd10_1,tbl_byomei.byomeikana"
            End If

            'daylist作成
            For intMonth = 1 To intMonthCnt

                ' AddMonths works on the raw picker value, but the format below resets the day to
                ' 01, so a start day such as the 31st cannot shift which month each column covers.
                dtWork2 = txtDay1.Value.AddMonths(intMonth - 1)
                strCntEnd = dtWork2.ToString("yyyy/MM/01")

                strDay1 = strCntEnd.Replace("/", "")
                strDay2 = Get_GetumatuDay(strCntEnd).Replace("/", "")

                strWork1 = "sum(case when sryymd>='" & strDay1 & "' AND sryymd<='" & strDay2 & "' then 1 else 0 end) as A" & intMonth.ToString
                strSQL0 = strSQL0 & "," & strWork1
            Next

            ' strSQL1 is reused to hold the full statement, assembled as SELECT, FROM, WHERE,
            ' GROUP BY, ORDER BY; the per-month sums must already be in strSQL0 at this point.
            strSQL1 = strSQL0 & strSQL1 & strWhere & strSQL2 & strOrderBy

            intRtn = Set_Data(strSQL1)

        Catch ex As Exception
            ' Any exception while building or running the query ends in the same generic warning,
            ' and the exception text goes only to debug output.
            intRtn = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
        If intRtn <> 0 Then MessageBox.Show("集計に失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    'フォームロード
    Private Sub frmCalcMonth_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim intRtn As Integer
        Dim intCol As Integer
        Me.Icon = My.Forms.frmMain.Icon 'アイコンセット
        ' DateTimePickerコントロールの初期値を設定
        Me.txtDay2.Value = CDate(Date.Now.ToString("yyyy/MM/01"))
        Me.txtDay1.Value = Me.txtDay2.Value.AddMonths(-11)

        '診療科
        If intORCAKaCount > 0 Then
            ' The department arrays are read from index 1 through intORCAKaCount, and each item is
            ' written as code-name to match the hyphen split in cmdStart_Click.
            For intCol = 1 To intORCAKaCount
                Me.cmbKa.Items.Add(strORCAKaCode(intCol) & "-" & strORCAKaName(intCol))
            Next
            System.Windows.Forms.Application.DoEvents()
        End If

        '小分類データ設定
        intRtn = Set_icd10()
    End Sub

    ''' <summary>
    ''' Runs the query through Execute_QueryNpgSQL and copies each record of NpgsqlDataRdr into a
    ''' new grid row. It returns 0 on success even when no rows come back, and -1 on a query error
    ''' or exception.
    ''' </summary>
    Private Function Set_Data(strWWSQL As String) As Integer
        Dim intRtn As Integer = -1
        Dim intDgvCnt As Integer = 0
        Dim intRet As Integer = 0
        Dim strDay1 As String
        Dim strDay2 As String
        Dim intMonthCnt As Integer = 0
        Dim intMonth As Integer = 0
        Dim strFld As String
        Try
            Cursor.Current = Cursors.WaitCursor

            intRtn = Execute_QueryNpgSQL(strWWSQL, 1)
            If intRtn <> 0 Then Exit Try

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then

                strDay1 = txtDay1.Value.ToString
                strDay2 = txtDay2.Value.ToString

                '月数の集計
                intMonthCnt = DateDiff("m", strDay1, strDay2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1

                ' Starting at -1 makes the first added row index 0; this relies on Set_Grid having
                ' emptied the grid beforehand.
                intDgvCnt = -1
                intRet = 0
                With Me.dgvData
                    ' The grid is hidden while rows are added and shown again afterwards,
                    ' including in the exception handler, so a failure never leaves it invisible.
                    .Visible = False
                    Do While NpgsqlDataRdr.Read()
                        '行追加
                        intDgvCnt = intDgvCnt + 1
                        .Rows.Add()
                        ' Cells 0 to 2 are fixed: disease code, name and total count over the
                        ' whole range.
                        .Rows(intDgvCnt).Cells(0).Value = NpgsqlDataRdr("byomeicd").ToString.Trim
                        .Rows(intDgvCnt).Cells(1).Value = NpgsqlDataRdr("byomei").ToString.Trim
                        .Rows(intDgvCnt).Cells(2).Value = NpgsqlDataRdr("byo_count").ToString.Trim
                        For intMonth = 1 To intMonthCnt
                            strFld = "A" & intMonth.ToString
                            .Rows(intDgvCnt).Cells(2 + intMonth).Value = NpgsqlDataRdr(strFld).ToString.Trim
                        Next
                        ' After the loop, intMonth is intMonthCnt + 1, so the ICD10 column falls
                        ' right after the last month and kana comes after that. This must match
                        ' the column layout in Set_Grid.
                        .Rows(intDgvCnt).Cells(2 + intMonth).Value = NpgsqlDataRdr("icd10_1").ToString.Trim
                        intMonth = intMonth + 1
                        .Rows(intDgvCnt).Cells(2 + intMonth).Value = NpgsqlDataRdr("byomeikana").ToString.Trim

                        intRet = intRet + 1
                        '終了判定処理
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                    .Visible = True
                End With
                Call NpgsqlDataRdr.Close()
            End If

            intRtn = 0

        Catch ex As Exception
            Me.dgvData.Visible = True
            intRtn = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
        Return intRtn
    End Function

    ''' <summary>
    ''' Clears all rows and columns, then rebuilds the layout: code, name and total in columns 0–2,
    ''' one column per month from 3, then icd10 and kana. With 12 months, the month columns are
    ''' 3–14, icd10 is 15 and kana is 16.
    ''' </summary>
    Private Function Set_Grid() As Integer
        Dim intRtn As Integer = -1
        Dim intCnt As Integer
        Dim intRowCnt As Integer
        Dim strDay1 As String
        Dim strDay2 As String
        Dim strWork As String = ""
        Try

            Cursor.Current = Cursors.WaitCursor


            strDay1 = txtDay1.Value.ToString("yyyy/MM/01")
            strDay2 = txtDay2.Value.ToString("yyyy/MM/01")

            '月数の集計
            intCnt = DateDiff("m", strDay1, strDay2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1

            With Me.dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    ' Removing index 0 repeatedly, with the count fixed when the loop starts,
                    ' empties the collection without skipping entries as indexes shift.
                    For intRowCnt = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If
                If .ColumnCount > 0 Then
                    For intRowCnt = 1 To .ColumnCount
                        .Columns.RemoveAt(0)
                    Next
                End If
                .Visible = True
            End With
            '項目設定-----------------------------------
            With Me.dgvData
                .Visible = False

                ' 行ヘッダーのテキスト位置の変更
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                '列追加
                .Columns.Add("column1", "病名CD")
                .Columns(0).HeaderText = "病名CD"
                .Columns(0).Width = 100
                '列追加
                .Columns.Add("column2", "傷病名")
                .Columns(1).HeaderText = "傷病名"
                .Columns(1).Width = 300
                '列追加
                .Columns.Add("column3", "件数")
                .Columns(2).HeaderText = "件数"
                .Columns(2).Width = 100
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                '月でループ
                For intRowCnt = 1 To intCnt
                    ' Month headers are built from the same start picker and offset as the A
                    ' columns in cmdStart_Click, so header n labels column An.
                    strWork = txtDay1.Value.AddMonths(intRowCnt - 1).ToString("yyyy/MM")
                    '列追加
                    .Columns.Add("column" & (intRowCnt + 2).ToString, strWork)
                    .Columns(2 + intRowCnt).HeaderText = strWork
                    .Columns(2 + intRowCnt).Width = 80
                    .Columns(2 + intRowCnt).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                '列追加
                .Columns.Add("column" & (intRowCnt + 2).ToString, "icd10")
                .Columns(2 + intRowCnt).HeaderText = "icd10"
                .Columns(2 + intRowCnt).Width = 80
                intRowCnt = intRowCnt + 1
                '列追加
                .Columns.Add("column" & (intRowCnt + 2).ToString, "カナ")
                .Columns(2 + intRowCnt).HeaderText = "カナ"
                .Columns(2 + intRowCnt).Width = 260

                ' Freezing column 1 also freezes column 0, so the code and name stay visible while
                ' the month columns scroll sideways.
                .Columns(1).Frozen = True

            End With
            Me.dgvData.Visible = True
            Cursor.Current = Cursors.Default

            intRtn = 0

        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function

    ''' <summary>
    ''' Reads icd.dat from the folder returned by Get_AppPath2 as Shift_JIS comma-separated text,
    ''' adding one "field0-field1" item per record. It returns 0 on success and 1 on any exception,
    ''' such as a missing file or a record with fewer than two fields.
    ''' </summary>
    Private Function Set_icd10() As Integer

        Dim data() As String

        Dim objReader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Dim strPath As String

        Try
            'ファイル読み込み
            strPath = Get_AppPath2() & "\icd.dat"

            objReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(strPath, System.Text.Encoding.GetEncoding("Shift_JIS"))

            'フィールドタイプを区切り値に設定する
            objReader.TextFieldType = FileIO.FieldType.Delimited
            'デリミタを , に設定する
            objReader.SetDelimiters(",")
            'clear
            Me.cmbICD10.Items.Clear()

            'データを読み込む
            Do Until objReader.EndOfData

                data = objReader.ReadFields()

                Me.cmbICD10.Items.Add(data(0) & "-" & data(1))

                'フォームが動かなくなるから必要
                System.Windows.Forms.Application.DoEvents()
            Loop

        Catch ex As Exception
            Return 1
        Finally
            ' The parser is closed in Finally, so the file handle is released on both the success
            ' path and the error path.
            If objReader IsNot Nothing Then objReader.Close()
        End Try
        Return 0
    End Function

End Class
