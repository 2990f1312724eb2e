' 代替部品 (stand-in): 入手できない市販帳票コンポーネント VBReport.XlsReportCtrl の代わり。
' Excel (.xls) のひな形を NPOI で読み、ページ毎にひな形シートを複写してセルへ値を書き、
' 出来上がったブックをファイルへ書き出す。プレビュー画面と印刷 (描画・プリンタ) は作らない。
Imports NPOI.HSSF.UserModel

Namespace VBReport.XlsReportCtrl
    Public Enum xlCtrlMode
        Previewer = 0
    End Enum

    Public Class XlsReportCtrl
        Inherits System.Windows.Forms.UserControl

        Private objBook As HSSFWorkbook
        Private objSheet As NPOI.SS.UserModel.ISheet
        Private strPageName As String
        Private intTemplate As Integer
        Private intPage As Integer

        ' 動作モード (この代替部品はプレビューを作らないので保持するだけ)
        Public Property CtrlMode As xlCtrlMode

        ' ひな形ファイルを開き、複写元のシートを決める
        Public Sub ReportStart(ByVal strTemplate As String, ByVal strSheetName As String)
            Using fs As New System.IO.FileStream(strTemplate, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                objBook = New HSSFWorkbook(fs)
            End Using
            intTemplate = objBook.GetSheetIndex(strSheetName)
            If intTemplate < 0 Then Throw New System.ArgumentException(strSheetName & " シートがひな形にありません。")
            strPageName = strSheetName
            intPage = 0
        End Sub

        ' ひな形シートを複写して次のページを始める
        Public Sub PageStart()
            intPage += 1
            objSheet = objBook.CloneSheet(intTemplate)
            objBook.SetSheetName(objBook.GetSheetIndex(objSheet), strPageName & "_" & intPage.ToString)
        End Sub

        ' 現在のページのセルに値を書く (行・列は 0 始まり)
        Public Sub SetCell(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strValue As String)
            Dim objRow As NPOI.SS.UserModel.IRow = If(objSheet.GetRow(intRow), objSheet.CreateRow(intRow))
            Dim objCell As NPOI.SS.UserModel.ICell = If(objRow.GetCell(intCol), objRow.CreateCell(intCol))
            objCell.SetCellValue(strValue)
        End Sub

        ' ひな形シートを除いたブックをファイルへ書き出す
        Public Sub ReportEnd(ByVal strOutFile As String)
            objBook.RemoveSheetAt(intTemplate)
            Using fs As New System.IO.FileStream(strOutFile, System.IO.FileMode.Create)
                objBook.Write(fs)
            End Using
            objBook = Nothing
        End Sub
    End Class
End Namespace
