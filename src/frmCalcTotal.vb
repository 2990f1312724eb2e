''' <summary>
''' Counts how often each disease code appears in patient disease records within a date range, and
''' shows the counts in dgvData for CSV export or an Excel report. Load sets the dates and fills the
''' department list from the shared arrays and the ICD10 list from icd.dat. It then builds the grid
''' columns. cmdStart turns the filter controls into one grouped SQL query, and Set_Data refills the
''' grid from NpgsqlDataRdr. Export and print only use rows already in the grid, so a search must be
''' run first.
''' </summary>
Public Class frmCalcTotal
    'コード毎に集計

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        '閉じる
        Me.Close()
    End Sub
    ''' <summary>
    ''' Exports whatever the grid currently holds. An empty file name from Save_FileName stops the
    ''' export. A DGV2CSV result of 0 is reported as success.
    ''' </summary>
    Private Sub cmdOut_Click(sender As Object, e As EventArgs) Handles cmdOut.Click
        Dim intRtn As Integer
        Dim strFileName As String
        If dgvData.Rows.Count = 0 Then
            MessageBox.Show("集計実行後にCSV出力を実行して下さい。", "指定エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        strFileName = Save_FileName("病名コード毎集計" & DateTime.Now.ToString("yyyyMMdd-HHmmss") & ".csv", _
                                    Get_AppPath2(), _
                                    "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*", _
                                    "保存先の指定")
        If strFileName.Length = 0 Then
            MessageBox.Show("ファイル指定が必要です。", _
                            "ファイル名未指定", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            Exit Sub
        End If


        ' Declining the delete ends the export and leaves the existing file as it is.
        If System.IO.File.Exists(strFileName) Then
            ' 削除しない場合は出力しない
            If MessageBox.Show("同一名のファイルがあります。削除後に実施しますか？", _
                               "削除確認", _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) _
            = Windows.Forms.DialogResult.Yes Then

                System.IO.File.Delete(strFileName)
            Else
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        intRtn = DGV2CSV(dgvData, strFileName)
        Cursor.Current = Cursors.Default
        If intRtn = 0 Then
            MessageBox.Show(strFileName & "で出力しました。", _
                         "CSVファイル出力", _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Information)
        Else
            MessageBox.Show("CSVファイルに失敗しました。", _
                         "エラー発生", _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation)

        End If
    End Sub

    ''' <summary>
    ''' Printing also requires rows in the grid. strViewCaption is set before DGV2EXCEL is given the
    ''' grid and the .xls path in the application folder.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click

        Dim intRtn As Integer
        If dgvData.Rows.Count = 0 Then
            MessageBox.Show("検索を行って実行して下さい。", _
                            "病名コード毎集計発行不可", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        strViewCaption = "病名コード毎集計"
        intRtn = DGV2EXCEL(XlsReportCtrl1, dgvData, Get_AppPath2() & "\病名コード毎集計.xls", "病名コード毎集計", 59)

    End Sub

    ''' <summary>
    ''' Builds the query from five string pieces joined in SQL clause order, so filters go into
    ''' strWWSQL_Where and sorting into strWWSQL_Sort. Any exception while building or running the
    ''' query becomes intRtn = -1 and one error message.
    ''' </summary>
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        Dim intRtn As Integer, lngCount As Integer, lngGainyu As Integer
        Dim strHenkan As String()
        Dim strCode As String()

        Dim strWWSQL_Sel As String = "SELECT tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1, Count(tbl_ptbyomei.sryymd) AS byo_count"
        Dim strWWSQL_From As String = " FROM tbl_ptbyomei INNER JOIN tbl_byomei ON tbl_ptbyomei.khnbyomeicd = tbl_byomei.byomeicd"
        Dim strWWSQL_Group As String = " GROUP BY tbl_byomei.byomeicd, tbl_byomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1"
        Dim strWWSQL_Sort As String = ""
        Dim strWWSQL_Where As String

        Dim strPrm1 As String, strPrm2 As String
        lngGainyu = 0
        Cursor.Current = Cursors.WaitCursor
        Try


            'パラメータ

            strPrm1 = txtDay1.Value.ToString("yyyyMMdd")
            strPrm2 = txtDay2.Value.ToString("yyyyMMdd")

            ' Dates are eight-digit yyyyMMdd text compared as strings against sryymd. The digits
            ' run from year to day, so string order matches date order, and the range includes
            ' both ends.
            strWWSQL_Where = " WHERE (tbl_ptbyomei.sryymd>='" & strPrm1 & "' And tbl_ptbyomei.sryymd<='" & strPrm2 & "')"

            strWWSQL_Where = strWWSQL_Where & " AND tbl_byomei.haisiymd='99999999'"

            If cmbGainyu.Text.Length > 0 Then
                ' Only these two exact captions add a filter, and each one also keeps rows whose
                ' nyugaikbn is a single space. Any other text leaves that column unfiltered.
                If cmbGainyu.Text = "外来のみ" Then
                    strWWSQL_Where = strWWSQL_Where & " AND (tbl_ptbyomei.nyugaikbn='2' or tbl_ptbyomei.nyugaikbn=' ')"
                ElseIf cmbGainyu.Text = "入院のみ" Then
                    strWWSQL_Where = strWWSQL_Where & " AND (tbl_ptbyomei.nyugaikbn='1' or tbl_ptbyomei.nyugaikbn=' ')"
                End If
            End If

            If cmbKa.Text.Length > 0 Then
                ' Items have the form code-name, so element 0 is the department code. Single
                ' quotes are doubled before the code goes into the SQL literal.
                strHenkan = cmbKa.Text.Split("-"c)
                strWWSQL_Where = strWWSQL_Where & " AND tbl_ptbyomei.sryka='" & strHenkan(0).Replace("'", "''") & "'"

            End If
            If cmbICD10.Text.Length > 0 Then
                strCode = cmbICD10.Text.Split("-"c)
                ' Prefix match on icd10_1, using the length of the chosen code. For an item
                ' "A12-x", strCode(0) is "A12" with length 3, which gives
                ' substr(tbl_byomei.icd10_1,1,3) ='A12'.
                lngCount = strCode(0).Length
                strWWSQL_Where = strWWSQL_Where & " AND substr(tbl_byomei.icd10_1,1," & lngCount.ToString & ") ='" & strCode(0).Replace("'", "''") & "'"
            End If

            ' If no option is checked, strWWSQL_Sort stays empty and no ORDER BY is added.
            ' Ordering by Count works because the query is grouped.
            If optSort1.Checked = True Then
                strWWSQL_Sort = " ORDER BY tbl_byomei.byomeikana"
            ElseIf optSort2.Checked = True Then
                strWWSQL_Sort = " ORDER BY Count(tbl_ptbyomei.sryymd) DESC,tbl_byomei.byomeikana"
            ElseIf optSort3.Checked = True Then
                strWWSQL_Sort = " ORDER BY tbl_byomei.icd10_1,tbl_byomei.byomeikana"
            End If

            Dim strWWSQL As String = strWWSQL_Sel & _
                                       strWWSQL_From & _
                                       strWWSQL_Where & _
                                       strWWSQL_Group & _
                                       strWWSQL_Sort

            intRtn = Set_Data(strWWSQL)

        Catch ex As Exception
            intRtn = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
        If intRtn <> 0 Then MessageBox.Show("集計に失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub


    Private Sub frmCalcTotal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim intRtn As Integer
        Dim i As Integer
        Me.Icon = frmMain.Icon

        ' Formatting with day 01 and converting back gives the first day of the current month.
        txtDay1.Value = CDate(DateTime.Now.ToString("yyyy/MM/01"))
        txtDay2.Value = CDate(Get_GetumatuDay(txtDay1.Value))

        '診療科をセット
        If intORCAKaCount > 0 Then
            ' The department arrays are read from index 1 through intORCAKaCount. Each item is
            ' joined as code-name so that cmdStart can split it on "-".
            For i = 1 To intORCAKaCount

                cmbKa.Items.Add(strORCAKaCode(i) & "-" & strORCAKaName(i))
            Next i
            Application.DoEvents()
        End If

        intRtn = Set_ICD10()

        intRtn = Set_Grid()


    End Sub


    ''' <summary>
    ''' Empties the grid, runs the query through Execute_QueryNpgSQL and copies each reader row into
    ''' the grid. It returns a non-zero code from the query call unchanged, -1 on an exception, and
    ''' 0 otherwise.
    ''' </summary>
    Private Function Set_Data(ByVal strWWSQL As String) As Integer
        Dim lngRec As Integer = 0
        Dim lngCount As Integer = 0
        Dim lngList As Integer = 0

        Set_Data = -1
        Try
            Cursor.Current = Cursors.WaitCursor
            With dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    ' The loop bound is evaluated once at the start. Removing row 0 that many
                    ' times therefore empties the grid, even though Rows.Count shrinks on each
                    ' pass.
                    For lngCount = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next lngCount
                End If
                .Visible = True
            End With


            Set_Data = Execute_QueryNpgSQL(strWWSQL, 1)
            If Set_Data <> 0 Then Exit Try

            ' An empty result leaves the grid empty and the function still returns 0.
            If Not (NpgsqlDataRdr Is Nothing OrElse Not NpgsqlDataRdr.HasRows) Then

                ' lngRec starts at -1 and is incremented before Rows.Add, so it is the index of
                ' the row just added: 0 for the first record.
                lngRec = -1
                lngList = 0

                With dgvData
                    .Visible = False

                    Do While NpgsqlDataRdr.Read()
                        '項目の定義を取得します

                        lngRec += 1
                        .Rows.Add()
                        ' Cell positions 0 to 4 must match the column order from Set_Grid, which
                        ' differs from the SELECT order: the count goes in column 2 and the kana
                        ' in column 4.
                        .Rows(lngRec).Cells(0).Value = NpgsqlDataRdr("byomeicd").ToString.Trim
                        .Rows(lngRec).Cells(1).Value = NpgsqlDataRdr("byomei").ToString.Trim
                        .Rows(lngRec).Cells(2).Value = NpgsqlDataRdr("byo_count").ToString.Trim
                        .Rows(lngRec).Cells(3).Value = NpgsqlDataRdr("icd10_1").ToString.Trim
                        .Rows(lngRec).Cells(4).Value = NpgsqlDataRdr("byomeikana").ToString.Trim

                        '表示処理
                        lngList += 1
                        Application.DoEvents()
                    Loop
                    .Visible = True
                End With
                NpgsqlDataRdr.Close()
            End If
            Set_Data = 0


        Catch ex As Exception
            dgvData.Visible = True
            Set_Data = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default

    End Function
    ''' <summary>
    ''' Appends five columns in the fixed order that Set_Data writes to. Columns are added rather
    ''' than replaced, and only Load calls this function.
    ''' </summary>
    Private Function Set_Grid() As Integer
        Dim intLine As Integer

        Set_Grid = -1
        Try
            Cursor.Current = Cursors.WaitCursor

            With dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    For intLine = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next intLine
                End If
                .Visible = True
            End With


            With dgvData
                .Visible = False
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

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

                .Columns.Add("column4", "ICD10")
                .Columns(3).HeaderText = "ICD10"
                .Columns(3).Width = 80

                .Columns.Add("column5", "カナ")
                .Columns(4).HeaderText = "カナ"
                .Columns(4).Width = 260

            End With
            dgvData.Visible = True

            Cursor.Current = Cursors.Default

            Set_Grid = 0
            Exit Function
        Catch ex As Exception
            Set_Grid = -1
        End Try
    End Function
    ''' <summary>
    ''' Fills cmbICD10 from icd.dat in the application folder, read as Shift_JIS comma-separated
    ''' fields. The first two fields of each line become a code-name item. Returns 1 on any
    ''' exception, for example a missing file or a line with fewer than two fields, and 0 otherwise.
    ''' </summary>
    Private Function Set_ICD10() As Integer

        Dim TxtFld As String()
        Dim strFilePath As String
        Try
            strFilePath = Get_AppPath2() & "\icd.dat"
            Using tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser _
             (strFilePath, System.Text.Encoding.GetEncoding("Shift_JIS"))

                tfp.TextFieldType = FileIO.FieldType.Delimited
                tfp.SetDelimiters(",")

                ' The list is cleared only after the file has opened, so a failed open keeps any
                ' existing items.
                cmbICD10.Items.Clear()
                Do Until tfp.EndOfData = True
                    TxtFld = tfp.ReadFields()

                    cmbICD10.Items.Add(TxtFld(0) & "-" & TxtFld(1))
                    Application.DoEvents()
                Loop
            End Using

        Catch ex As Exception   'エラー
            Return 1
        End Try
        Return 0
    End Function
End Class
