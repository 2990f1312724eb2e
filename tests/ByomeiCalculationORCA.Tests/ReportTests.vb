Imports NPOI.HSSF.UserModel

' 発行: グリッドを Excel 帳票 (ひな形の複写) に 59 行ずつ出力する
Public Class ReportTests
    <Fact>
    Public Sub Issue_RefusesEmptyGrid_WritesCaptionHeadersAndRows59ToAPage()
        ' 未コード化病名を 60 件足して、3月の結果を 63 行にする
        Prepare("INSERT INTO tbl_ptbyomei SELECT '0000999', '自由病名' || lpad(n::text, 3, '0'), '20260320', '2', '01' FROM generate_series(1, 60) AS n;")
        Dim frm As New frmCalcNoCode
        Set_Range(frm, #3/1/2026#, #3/31/2026#)
        Using dw As New DialogWatcher
            frm.cmdPrint.PerformClick()
            ' Issuing a report before a search is refused with this message.
            Assert.Equal({"検索を行って実行して下さい。"}, dw.Messages)
        End Using

        frm.cmdStart.PerformClick()
        Dim lstGrid As List(Of String) = Grid_Rows(frm.dgvData)
        Assert.Equal(63, lstGrid.Count)
        Dim strFile As String
        Using dw As New DialogWatcher
            frm.cmdPrint.PerformClick()
            Assert.Single(dw.Messages)
            Assert.EndsWith("で出力しました。", dw.Messages(0))
            ' The output path is the success message without its fixed suffix.
            strFile = dw.Messages(0).Replace("で出力しました。", "")
        End Using

        Dim book As HSSFWorkbook
        Using fs As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)
            book = New HSSFWorkbook(fs)
        End Using
        ' 63 rows at 59 per page make two pages, and ReportEnd removes the template sheet, so only
        ' the two page copies remain.
        Assert.Equal(2, book.NumberOfSheets)
        Dim lstSheet As New List(Of String)
        For intSheet As Integer = 0 To 1
            Dim sh As NPOI.SS.UserModel.ISheet = book.GetSheetAt(intSheet)
            ' Joins the first three cells of row r with "|".
            Dim Cells = Function(r As Integer) String.Join("|", Enumerable.Range(0, 3).Select(Function(c) sh.GetRow(r).GetCell(c).StringCellValue))
            Assert.Equal("未コード化病名集計", sh.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("病名CD|傷病名|件数", Cells(1))
            ' Data starts at row 2 below the caption and headers; page 1 holds 59 rows and page 2
            ' holds the remaining 4, ending at the first empty first cell.
            For intRow As Integer = 2 To 60
                If sh.GetRow(intRow).GetCell(0).StringCellValue = "" Then Exit For
                lstSheet.Add(Cells(intRow))
            Next
            ' lstSheet collects rows from both sheets, so the count is checked after sheet 0 only.
            If intSheet = 0 Then Assert.Equal(59, lstSheet.Count)
        Next
        ' Both pages together must repeat the grid rows in order.
        Assert.Equal(lstGrid, lstSheet)
        frm.Close()
    End Sub
End Class
