' 4 つの集計画面 (集計ボタン) と、その条件・空の結果・CSV 出力の決まり
Public Class TallyTests
    <Fact>
    Public Sub CodeTally_CountsPerDiseaseCode_SkipsAbolished_ListsDepartmentsAndICD10()
        Prepare()
        Dim frm As New frmCalcTotal
        Set_Range(frm, #3/1/2026#, #3/31/2026#)
        ' Departments appear as code-name pairs built from the two 1005 rows.
        Assert.Equal({"01-内科", "02-小児科"}, frm.cmbKa.Items.Cast(Of String))
        Assert.Contains("J06-多部位及び部位不明の急性上気道感染症", frm.cmbICD10.Items.Cast(Of String))

        frm.cmdStart.PerformClick()
        ' March: A000001 counts 0301, 0302 and 0331 (0228 and 0401 fall outside), B000002 its
        ' three 0305 rows, and 0000999 four free-text rows. D000004, dated 20200101 in tbl_byomei,
        ' is left out. The expected order follows the kana ｱ, ｲ, ｳ, ﾐ.
        Assert.Equal({"A000001|病名A|3|J06|ｱ", "B000002|病名B|3|I10|ｲ", "C000003|病名C|1|J45|ｳ", "0000999|未コード化傷病名|4||ﾐ"}, Grid_Rows(frm.dgvData))
        frm.Close()
    End Sub

    <Fact>
    Public Sub DayTally_HasOneColumnPerDayOfTheMonth()
        Prepare()
        Dim frm As New frmCalcDay
        ' A single day is chosen, yet the expected columns and counts cover all of March, so this
        ' tally works on the month of the start date.
        Set_Range(frm, #3/15/2026#, #3/15/2026#)
        frm.cmdStart.PerformClick()

        Assert.Equal(3 + 31 + 2, frm.dgvData.ColumnCount)
        Assert.Equal("03/01", frm.dgvData.Columns(3).HeaderText)
        Assert.Equal("03/31", frm.dgvData.Columns(33).HeaderText)
        Dim strA As String() = Grid_Rows(frm.dgvData)(0).Split("|"c)
        ' Row A000001 reads code, name and total 3, then 03/01 = 1 and 03/02 = 1; Skip(33) starts
        ' at 03/31, and days without rows show 0.
        Assert.Equal({"A000001", "病名A", "3", "1", "1"}, strA.Take(5))
        Assert.Equal({"1", "J06", "ｱ"}, strA.Skip(33))
        Assert.Equal(3, strA.Skip(3).Take(31).Count(Function(s) s <> "0"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub MonthTally_HasOneColumnPerMonthOfTheRange()
        Prepare()
        Dim frm As New frmCalcMonth
        Set_Range(frm, #2/1/2026#, #4/1/2026#)
        frm.cmdStart.PerformClick()

        Assert.Equal({"病名CD", "傷病名", "件数", "2026/02", "2026/03", "2026/04", "icd10", "カナ"}, frm.dgvData.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        ' For A000001, 0228 gives February 1 and March gives 3. Because the end date 4/1 is
        ' included, 0401 counts in April, for a total of 5.
        Assert.Equal("A000001|病名A|5|1|3|1|J06|ｱ", Grid_Rows(frm.dgvData)(0))
        Assert.Equal("B000002|病名B|3|0|3|0|I10|ｲ", Grid_Rows(frm.dgvData)(1))
        frm.Close()
    End Sub

    <Fact>
    Public Sub NoCodeTally_ListsFreeTextNamesOfTheUncodedDisease()
        Prepare()
        Dim frm As New frmCalcNoCode
        Set_Range(frm, #3/1/2026#, #3/31/2026#)
        frm.cmdStart.PerformClick()
        ' Sorted so the assertion ignores grid row order; the name with a comma and quotes is
        ' exercised again by the CSV test.
        Assert.Equal({"0000999|自由病名X|2", "0000999|自由病名Y|1", "0000999|頭痛,""疑い""|1"}, Grid_Rows(frm.dgvData).OrderBy(Function(s) s, StringComparer.Ordinal))
        frm.Close()
    End Sub

    <Fact>
    Public Sub Filters_InOutpatientDepartmentICD10AndSortOrders()
        Prepare()
        Dim frm As New frmCalcTotal
        Set_Range(frm, #3/1/2026#, #3/31/2026#)
        ' Codes are 7 characters and field 2 is the count, so each row reduces to e.g. A000001=3.
        Dim Codes = Function() Grid_Rows(frm.dgvData).Select(Function(s) s.Substring(0, 7) & "=" & s.Split("|"c)(2)).ToArray()

        ' 入外区分が空白の行は外来のみ・入院のみの両方に入る
        frm.cmbGainyu.Text = "外来のみ"
        frm.cmdStart.PerformClick()
        ' Outpatient only keeps flag 2 and blank rows: A000001 counts 0301 and the blank 0331 but
        ' not 0302, and 0000999 counts both X rows and the 頭痛 row.
        Assert.Equal({"A000001=2", "B000002=3", "0000999=3"}, Codes())
        frm.cmbGainyu.Text = "入院のみ"
        frm.cmdStart.PerformClick()
        ' Inpatient only keeps flag 1 and blank rows: A000001's 0302 and 0331, C000003, and
        ' 0000999's Y row.
        Assert.Equal({"A000001=2", "C000003=1", "0000999=1"}, Codes())

        frm.cmbGainyu.Text = ""
        frm.cmbKa.Text = "02-小児科"
        frm.cmdStart.PerformClick()
        Assert.Equal({"A000001=1", "B000002=3", "0000999=1"}, Codes())

        ' ICD10 は選んだコードの長さの前方一致
        frm.cmbKa.Text = ""
        frm.cmbICD10.Text = "J-呼吸器系の疾患"
        frm.cmdStart.PerformClick()
        Assert.Equal({"A000001=3", "C000003=1"}, Codes())
        frm.cmbICD10.Text = "J06-多部位及び部位不明の急性上気道感染症"
        frm.cmdStart.PerformClick()
        Assert.Equal({"A000001=3"}, Codes())

        frm.cmbICD10.Text = ""
        frm.optSort2.Checked = True
        frm.cmdStart.PerformClick()
        ' Expected by code, where 0000999 sorts before the letters.
        Assert.Equal({"0000999=4", "A000001=3", "B000002=3", "C000003=1"}, Codes())
        frm.optSort3.Checked = True
        frm.cmdStart.PerformClick()
        ' Expected by count, highest first, with B000002 ahead of A000001 at equal counts.
        Assert.Equal({"0000999=4", "B000002=3", "A000001=3", "C000003=1"}, Codes())
        frm.Close()
    End Sub

    <Fact>
    Public Sub EmptyResult_LeavesEmptyGrid_AndTheNextTallyStillWorks_AFailedQueryIsReported()
        Prepare()
        Dim frm As New frmCalcDay
        Set_Range(frm, #1/1/2025#, #1/1/2025#)
        Using dw As New DialogWatcher
            frm.cmdStart.PerformClick()
            Assert.Empty(dw.Messages)
        End Using
        ' No data for January 2025 gives zero rows and no message box.
        Assert.Equal(0, frm.dgvData.Rows.Count)

        frm.txtDay1.Value = #3/1/2026#
        frm.cmdStart.PerformClick()
        ' txtDay2 still holds 1/1/2025, yet the four March codes appear, matching the
        ' month-of-start behaviour above.
        Assert.Equal(4, frm.dgvData.Rows.Count)
        frm.Close()

        ' ORCA との接続が切れていれば、どの集計画面も失敗を知らせる
        NpgsqlConn.Close()
        For Each frmTally As Form In {New frmCalcTotal, New frmCalcDay, New frmCalcMonth, New frmCalcNoCode}
            Set_Range(frmTally, #3/1/2026#, #3/31/2026#)
            Using dw As New DialogWatcher
                Click(frmTally, "cmdStart")
                Assert.Equal({"集計に失敗しました。"}, dw.Messages)
            End Using
            frmTally.Close()
        Next
        ' Reopened for later tests; if an assertion fails first, Prepare still reconnects by
        ' starting the program again.
        NpgsqlConn.Open()
    End Sub

    <Fact>
    Public Sub CsvOutput_RefusesEmptyGrid_WritesTheGridAsShown_ReportsFailure_KeepsAnExistingFileUnlessDeleted()
        Prepare()
        Dim frm As New frmCalcNoCode
        Set_Range(frm, #3/1/2026#, #3/31/2026#)
        Using dw As New DialogWatcher
            frm.cmdOut.PerformClick()
            Assert.Equal({"集計実行後にCSV出力を実行して下さい。"}, dw.Messages)
        End Using

        frm.cmdStart.PerformClick()
        Dim strFile As String = IO.Path.GetTempFileName()
        Assert.Equal(0, DGV2CSV(frm.dgvData, strFile))
        Dim lstRead As New List(Of String)
        ' Reading back as Shift_JIS with quoted fields checks that the 頭痛 name, which holds a
        ' comma and quotes, survives intact.
        Using tfp As New FileIO.TextFieldParser(strFile, Text.Encoding.GetEncoding("Shift_JIS"))
            tfp.SetDelimiters(",")
            tfp.HasFieldsEnclosedInQuotes = True
            Do Until tfp.EndOfData
                lstRead.Add(String.Join("|", tfp.ReadFields()))
            Loop
        End Using
        Assert.Equal({"病名CD|傷病名|件数"}.Concat(Grid_Rows(frm.dgvData)), lstRead)

        ' The path uses an existing file as a folder, so writing cannot succeed and a non-zero
        ' code comes back.
        Assert.NotEqual(0, DGV2CSV(frm.dgvData, IO.Path.Combine(strFile, "no", "such.csv")))
        frm.Close()

        ' 同じ名前のファイルを削除しなければ、どの集計画面も出力しない
        strFile = IO.Path.Combine(IO.Path.GetTempPath(), "byomei_keep.csv")
        For Each frmTally As Form In {New frmCalcTotal, New frmCalcDay, New frmCalcMonth, New frmCalcNoCode}
            Set_Range(frmTally, #3/1/2026#, #3/31/2026#)
            Click(frmTally, "cmdStart")
            IO.File.WriteAllText(strFile, "keep")
            Using dw As New DialogWatcher(Sub(dlg) Save_As(dlg, strFile))
                ' The watcher fills the save dialog, then closes the duplicate-name prompt without
                ' confirming, so the file must keep its text.
                Click(frmTally, "cmdOut")
                Assert.Equal({"同一名のファイルがあります。削除後に実施しますか？"}, dw.Messages)
            End Using
            Assert.Equal("keep", IO.File.ReadAllText(strFile))
            frmTally.Close()
        Next
    End Sub
End Class
