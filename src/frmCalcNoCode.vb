' Counts disease names recorded without a proper code, per disease, over a chosen treatment-date
' range, and shows the results in a three-column grid that can be written to CSV or passed to an
' Excel report. On load the form sets the range to the current month, fills the department list
' from shared arrays, and builds the grid columns through Set_Grid. cmdStart builds a SQL query
' from the filter controls and hands it to Set_Data, which runs it through Execute_QueryNpgSQL and
' copies the shared NpgsqlDataRdr into the grid. Both output buttons refuse to run until the grid
' holds rows.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports Npgsql
Public Class frmCalcNoCode
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'フォームのインスタンスを破棄する
        Me.Close()
    End Sub
    ''' <summary>
    ''' The default file name carries a yyyyMMdd-HHmmss timestamp, so repeated exports suggest
    ''' distinct names. A zero-length result from Save_FileName is treated as a cancelled dialog.
    ''' </summary>
    Private Sub cmdOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut.Click
        Dim intRtn As Integer
        Dim strFn As String
        Dim strDate As DateTime

        If dgvData.Rows.Count = 0 Then
            MessageBox.Show("集計実行後にCSV出力を実行して下さい。", "指定エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        strDate = Date.Now
        strFn = Save_FileName("未コード化病名集計" & _
                              strDate.ToString("yyyyMMdd-HHmmss") & ".csv", _
                              Get_AppPath2(), "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*", "保存先の指定")
        If strFn.Length = 0 Then
            MessageBox.Show("ファイル指定が必要です。", "ファイル名未指定", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' An existing file is deleted only after the user confirms. Declining ends the export
        ' without writing anything.
        If System.IO.File.Exists(strFn) Then
            If MessageBox.Show("同一名のファイルがあります。削除後に実施しますか？", "削除確認", _
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                System.IO.File.Delete(strFn)
            Else
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        ' DGV2CSV reports success with 0. Any other value shows the failure message.
        intRtn = DGV2CSV(dgvData, strFn)
        Cursor.Current = Cursors.Default
        If intRtn = 0 Then
            MessageBox.Show(strFn & "で出力しました。", "CSVファイル出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("CSVファイルに失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If


    End Sub
    ''' <summary>
    ''' The caption is stored in the shared strViewCaption before DGV2EXCEL is called. The Excel
    ''' output therefore depends on that value being set first.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Dim intRtn As Integer
        '*****************************
        '印刷情報入力
        '*****************************
        If dgvData.Rows.Count = 0 Then
            MessageBox.Show("検索を行って実行して下さい。", "患者検索発行不可", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        '画面コントロール出力関連
        strViewCaption = "未コード化病名集計"
        intRtn = DGV2EXCEL(XlsReportCtrl1, dgvData, Get_AppPath2() & "\未コード化病名集計.xls", "未コード化病名集計", 59)
    End Sub
    ''' <summary>
    ''' The query joins patient disease rows to the disease master on khnbyomeicd and groups by
    ''' code, recorded name, kana and ICD-10. Each grid row is therefore one distinct recorded name,
    ''' and its count is the number of matching treatment-date entries.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim intRtn As Integer, intCount As Integer, intICD10 As Integer
        Dim strWHERE As String, strFROM As String, strGROUPBY As String
        Dim strKa() As String, strICD10() As String
        Dim strWSQL As String, strSelOrder As String
        Dim strDay1 As String, strDay2 As String
        '
        strWSQL = "SELECT tbl_byomei.byomeicd, tbl_ptbyomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1" & _
                  ", Count(tbl_ptbyomei.sryymd) AS byo_count"

        strFROM = " FROM tbl_ptbyomei INNER JOIN tbl_byomei ON tbl_ptbyomei.khnbyomeicd = tbl_byomei.byomeicd"

        strGROUPBY = " GROUP BY tbl_byomei.byomeicd, tbl_ptbyomei.byomei, tbl_byomei.byomeikana,tbl_byomei.icd10_1"

        strSelOrder = ""
        intCount = 0
        Cursor.Current = Cursors.WaitCursor

        Try
            '
            strDay1 = txtDay1.Value.ToString("yyyyMMdd")
            strDay2 = txtDay2.Value.ToString("yyyyMMdd")

            ' Dates are formatted as yyyyMMdd, so comparing the sryymd text follows calendar
            ' order. Both ends of the range are inclusive.
            strWHERE = " WHERE (tbl_ptbyomei.sryymd>='" & strDay1 & "' And tbl_ptbyomei.sryymd<='" & strDay2 & "')"
            strWHERE = strWHERE & " AND tbl_byomei.haisiymd='99999999'"
            'コード化されていない病名
            strWHERE = strWHERE & " AND khnbyomeicd='" & strByomeiNoCode & "'"

            ' Either choice also accepts a blank nyugaikbn, so rows without an
            ' inpatient/outpatient flag appear in both filtered views. Any other combo text adds
            ' no condition.
            If cmbGainyu.Text.Length > 0 Then
                If cmbGainyu.Text = "外来のみ" Then
                    strWHERE = strWHERE & " AND (tbl_ptbyomei.nyugaikbn='2' or tbl_ptbyomei.nyugaikbn=' ')"
                ElseIf cmbGainyu.Text = "入院のみ" Then
                    strWHERE = strWHERE & " AND (tbl_ptbyomei.nyugaikbn='1' or tbl_ptbyomei.nyugaikbn=' ')"
                End If
            End If
            ' Department entries have the form "code-name", and only the text before the first
            ' hyphen is used, with quotes doubled. For example, "01-Name" filters on sryka='01'.
            If cmbKa.Text.Length > 0 Then
                strKa = cmbKa.Text.Split("-"c)
                strWHERE = strWHERE & " AND tbl_ptbyomei.sryka='" & strKa(0).Replace("'", "''") & "'"
            End If
            ' The length of the code before the hyphen sets the substr length, which makes this a
            ' prefix match. For example, "C1-..." becomes substr(icd10_1,1,2)='C1' and matches
            ' every code starting with C1.
            If cmbICD10.Text.Length > 0 Then
                strICD10 = cmbICD10.Text.Split("-"c)
                intICD10 = strICD10(0).Length
                strWHERE = strWHERE & " AND substr(tbl_byomei.icd10_1,1," & intICD10.ToString & ") ='" & strICD10(0).Replace("'", "''") & "'"
            End If
            ' If no sort option is checked, no ORDER BY is added and row order is left to the
            ' database.
            If optSort1.Checked Then
                strSelOrder = " ORDER BY tbl_byomei.byomeikana"
            ElseIf optSort2.Checked Then
                strSelOrder = " ORDER BY Count(tbl_ptbyomei.sryymd) DESC,tbl_byomei.byomeikana"
            ElseIf optSort3.Checked Then
                strSelOrder = " ORDER BY tbl_byomei.icd10_1,tbl_byomei.byomeikana"
            End If
            strWSQL = strWSQL & strFROM & strWHERE & strGROUPBY & strSelOrder

            ' Set_Data returns 0 on success. Any exception while building the query also sets -1,
            ' so the failure message appears.
            intRtn = Set_Data(strWSQL)
        Catch ex As Exception
            intRtn = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
        If intRtn <> 0 Then MessageBox.Show("集計に失敗しました。", "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
    ''' <summary>
    ''' The start date comes from formatting today as yyyy/MM/01 and parsing it back, which gives
    ''' the first day of the current month. The end date is derived from that day by
    ''' Get_GetumatuDay.
    ''' </summary>
    Private Sub frmCalcNoCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRtn As Integer, intLoop As Integer

        '親フォームのアイコンをセット
        Me.Icon = frmMain.Icon
        '
        txtDay1.Value = CDate(DateTime.Now.ToString("yyyy/MM/01"))
        txtDay2.Value = Get_GetumatuDay(txtDay1.Value)
        '
        '診療科読込
        If intORCAKaCount > 0 Then
            ' The shared department arrays are read from index 1 through intORCAKaCount. Each item
            ' is built as "code-name", the form cmdStart later splits on the hyphen.
            For intLoop = 1 To intORCAKaCount
                cmbKa.Items.Add(strORCAKaCode(intLoop) & "-" & strORCAKaName(intLoop))
            Next
            Application.DoEvents()
        End If
        '
        intRtn = Set_Grid()
    End Sub
    ''' <summary>
    ''' Set_Data empties the grid by removing row 0 once for each existing row, with the grid hidden
    ''' during the change. If Execute_QueryNpgSQL returns nonzero, Exit Try skips the final ret = 0,
    ''' so that nonzero value is returned to the caller.
    ''' </summary>
    Private Function Set_Data(ByVal strWWSQL As String) As Integer
        Dim ret As Integer = -1

        Dim intCount As Integer = 0, intCount2 As Integer = 0
        Dim intLoop As Integer = 0


        Try
            Cursor.Current = Cursors.WaitCursor
            With dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    'グリッドクリア
                    For intLoop = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If
                .Visible = True
            End With
            '
            ret = Execute_QueryNpgSQL(strWWSQL, 1)
            If ret <> 0 Then Exit Try
            '
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                ' The counter starts at -1, so the first increment gives index 0. That index
                ' addresses the row just added by Rows.Add.
                intCount = -1
                intCount2 = 0
                With dgvData
                    .Visible = False
                    Do While NpgsqlDataRdr.Read

                        intCount = intCount + 1
                        .Rows.Add()
                        ' The cell indexes 0 to 2 must stay in step with the column order created
                        ' in Set_Grid.
                        .Rows(intCount).Cells(0).Value = NpgsqlDataRdr("byomeicd").ToString.Trim
                        .Rows(intCount).Cells(1).Value = NpgsqlDataRdr("byomei").ToString.Trim
                        .Rows(intCount).Cells(2).Value = NpgsqlDataRdr("byo_count").ToString.Trim
                        intCount2 = intCount2 + 1
                        Application.DoEvents()
                    Loop
                    .Visible = True
                End With
                ' The reader is closed here only when it returned rows.
                NpgsqlDataRdr.Close()
            End If
            ret = 0

        Catch ex As Exception
            ' The grid is made visible again so a failure while filling it does not leave it
            ' hidden.
            dgvData.Visible = True
            ret = -1
            Debug.Print(ex.Message)
        End Try
        Cursor.Current = Cursors.Default

        '
        Return ret
    End Function
    ''' <summary>
    ''' Set_Grid adds the three columns every time it runs, and Load calls it once. The count column
    ''' is right-aligned to suit numbers.
    ''' </summary>
    Private Function Set_Grid() As Integer
        Dim ret As Integer = -1
        Dim intCount As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
            With dgvData
                .Visible = False
                If .Rows.Count > 0 Then
                    For intCount = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If
                .Visible = True
            End With
            '
            '明細部
            With dgvData
                .Visible = False
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns.Add("column1", "病名CD")
                .Columns(0).HeaderText = "病名CD"
                .Columns(0).Width = 100
                .Columns.Add("column2", "傷病名")
                .Columns(1).HeaderText = "傷病名"
                .Columns(1).Width = 500
                .Columns.Add("column3", "件数")
                .Columns(2).HeaderText = "件数"
                .Columns(2).Width = 100
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            dgvData.Visible = True
            Cursor.Current = Cursors.Default
            ret = 0
        Catch ex As Exception
            ret = -1
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Each line's first two comma-separated fields are joined as "code-name", the form cmdStart
    ''' splits on. The function returns 1 on any exception, such as a missing file or a line with
    ''' fewer than two fields, and 0 otherwise.
    ''' </summary>
    Private Function Set_icd10() As Integer
        Dim strFile As String
        Dim strSplit() As String
        Try
            strFile = Get_AppPath2() & "\icd.dat"
            Using reader As New Microsoft.VisualBasic.FileIO.TextFieldParser( _
            strFile, System.Text.Encoding.GetEncoding("Shift_JIS"))

                ' 区切り文字をカンマに設定
                reader.TextFieldType = FileIO.FieldType.Delimited
                reader.SetDelimiters(",")
                cmbICD10.Items.Clear()
                Do Until reader.EndOfData
                    '1行読み込む
                    strSplit = reader.ReadFields()
                    cmbICD10.Items.Add(strSplit(0) & "-" & strSplit(1))
                    Application.DoEvents()
                Loop
            End Using

        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function
End Class
