' 共通処理モジュール
Module basNetKyoutuu
    ''' <summary>
    ''' Written into cell (0,0) of every page that DGV2EXCEL starts.
    ''' </summary>
    Public strViewCaption As String = ""                ' 帳票の表題

    ''' <summary>
    ''' Shared by the INI reader and writer and by the CSV export, so the INI and CSV files are read
    ''' and written as Shift_JIS.
    ''' </summary>
    Private ReadOnly encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ' 機　能 :実行ファイルのあるフォルダを返す
    Public Function Get_AppPath2() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ' 機　能 :実行ファイル名 (拡張子なし) を返す
    Public Function Get_AppExeName2() As String
        Return System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ' 機　能 :プログラムの INI ファイル名を返す
    Public Function Get_IniFile() As String
        ' For a program at C:\App\Prog.exe this gives C:\App\Prog.ini.
        Return Get_AppPath2() & "\" & Get_AppExeName2() & ".ini"
    End Function

    ' 機　能 :起動時のコマンドライン引数を返す
    Public Function Get_CommandLine() As String
        Return Microsoft.VisualBasic.Interaction.Command()
    End Function

    ' 機　能 :INI ファイルの行から、セクションのキーの行番号を返す (なければ -1)
    '         intEnd には対象セクションの最終行 (セクションがなければ -1) を返す
    Private Function Find_IniLine(ByVal lstLine As List(Of String), ByVal strSection As String, ByVal strKey As String, ByRef intEnd As Integer) As Integer
        ' Holds the section of the line being scanned; lines before any header belong to section
        ' "".
        Dim strNow As String = ""
        Dim strLine As String
        intEnd = -1
        For intLine As Integer = 0 To lstLine.Count - 1
            strLine = lstLine(intLine).Trim
            If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                ' The name inside the brackets is trimmed, so "[ ORCA ]" matches "ORCA".
                strNow = strLine.Substring(1, strLine.Length - 2).Trim
            End If
            ' The comparison ignores case. intEnd moves to every line scanned while inside the
            ' section, including the header and blank lines, so it ends on the last line before
            ' the next header.
            If String.Compare(strNow, strSection, True) = 0 Then
                intEnd = intLine
                ' A key line needs "=" after at least one character; the text before the first "="
                ' is trimmed and compared without regard to case, so "=x" never matches.
                If strLine.IndexOf("=") > 0 AndAlso String.Compare(strLine.Substring(0, strLine.IndexOf("=")).Trim, strKey, True) = 0 Then
                    Return intLine
                End If
            End If
        Next
        ' Returning -1 still leaves intEnd set when the section exists, and the writer uses that
        ' to place a new key.
        Return -1
    End Function

    ' 機　能 :INI ファイルから値を読込む (Win32 の GetPrivateProfileString と同じ形)
    ' 返り値 :バッファに入れた文字数
    Public Function GetPrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String, _
                                            ByVal sbReturn As System.Text.StringBuilder, ByVal intSize As Integer, ByVal strFile As String) As Integer
        Dim lstLine As New List(Of String)
        Dim strValue As String = strDefault
        Dim intLine As Integer, intEnd As Integer

        ' A missing file gives an empty list, so the default is returned.
        If System.IO.File.Exists(strFile) Then lstLine.AddRange(System.IO.File.ReadAllLines(strFile, encSJIS))
        intLine = Find_IniLine(lstLine, strSection, strKey, intEnd)
        ' The value is everything after the first "=", trimmed, so "Password=pass=1" reads as
        ' "pass=1".
        If intLine >= 0 Then strValue = lstLine(intLine).Substring(lstLine(intLine).IndexOf("=") + 1).Trim

        ' バッファの大きさ - 1 文字まで
        If strValue.Length > intSize - 1 Then strValue = strValue.Substring(0, Math.Max(intSize - 1, 0))
        ' With intSize 256 at most 255 characters are kept, and with intSize 0 or less the result
        ' is empty; the buffer is cleared first, so one StringBuilder can be reused across calls.
        sbReturn.Length = 0
        sbReturn.Append(strValue)
        ' The default counts too when the key is missing.
        Return strValue.Length
    End Function

    ' 機　能 :INI ファイルへ値を書込む (Win32 の WritePrivateProfileString と同じ形)
    ' 返り値 :成功 1 / 失敗 0
    Public Function WritePrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strValue As String, ByVal strFile As String) As Integer
        Dim lstLine As New List(Of String)
        Dim intLine As Integer, intEnd As Integer
        Try
            ' Each call reads the whole file, edits the list and rewrites every line, so writing
            ' five keys rewrites the file five times.
            If System.IO.File.Exists(strFile) Then lstLine.AddRange(System.IO.File.ReadAllLines(strFile, encSJIS))
            intLine = Find_IniLine(lstLine, strSection, strKey, intEnd)
            If intLine >= 0 Then
                ' Replaces the line in place, so "key = old" becomes "key=new" in the caller's
                ' spelling of the key.
                lstLine(intLine) = strKey & "=" & strValue
            Else
                ' セクションがなければ末尾に作る
                If intEnd < 0 Then
                    lstLine.Add("[" & strSection & "]")
                    intEnd = lstLine.Count - 1
                End If
                ' Inserts after intEnd, which is past any blank lines in the section: for
                ' "[A]","x=1","","[B]" the new key lands just before "[B]".
                lstLine.Insert(intEnd + 1, strKey & "=" & strValue)
            End If
            ' WriteAllLines creates a missing file; any I/O exception from reading or writing
            ' returns 0.
            System.IO.File.WriteAllLines(strFile, lstLine, encSJIS)
            Return 1
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return 0
        End Try
    End Function

    ' 機　能 :指定日の月の末日を "yyyy/MM/dd" で返す
    Public Function Get_GetumatuDay(ByVal dtDay As Date) As String
        ' Example: any day in February 2026 gives 2026/02/01, then 2026/03/01, then 2026/02/28;
        ' the "/" in a custom format is the current culture's date separator.
        Return New Date(dtDay.Year, dtDay.Month, 1).AddMonths(1).AddDays(-1).ToString("yyyy/MM/dd")
    End Function

    ' 機　能 :保存先ファイルを指定させる
    ' 返り値 :ファイル名 (キャンセル時は "")
    Public Function Save_FileName(ByVal strFileName As String, ByVal strInitDir As String, ByVal strFilter As String, ByVal strTitle As String) As String
        Using dlg As New SaveFileDialog
            dlg.FileName = strFileName
            dlg.InitialDirectory = strInitDir
            dlg.Filter = strFilter
            dlg.Title = strTitle
            ' 上書きの確認は呼出し元で行う
            dlg.OverwritePrompt = False
            ' OK returns the chosen path; closing or cancelling the dialog falls through to "".
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    ' 機　能 :CSV の 1 項目 (ダブルクォートで囲む)
    Private Function CSV_Field(ByVal objValue As Object) As String
        ' Nothing becomes "", and embedded quotes are doubled, so a"b is written as "a""b".
        Return """" & Convert.ToString(objValue).Replace("""", """""") & """"
    End Function

    ' 機　能 :DataGridView の表示内容 (見出し、各行) を Shift_JIS の CSV ファイルに出力する
    ' 返り値 :成功 0 / 失敗 -1
    Public Function DGV2CSV(ByVal dgv As DataGridView, ByVal strFileName As String) As Integer
        Try
            ' The False argument overwrites any existing file.
            Using sw As New System.IO.StreamWriter(strFileName, False, encSJIS)
                ' Columns includes hidden columns, so every column gets a header field and every
                ' row writes one field per cell.
                sw.WriteLine(String.Join(",", dgv.Columns.Cast(Of DataGridViewColumn).Select(Function(col) CSV_Field(col.HeaderText))))
                For Each row As DataGridViewRow In dgv.Rows
                    sw.WriteLine(String.Join(",", row.Cells.Cast(Of DataGridViewCell).Select(Function(cell) CSV_Field(cell.FormattedValue))))
                Next
            End Using
            Return 0
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return -1
        End Try
    End Function

    ' 機　能 :DataGridView の表示内容 (表題、見出し、各行) を Excel 帳票のひな形に入れてファイルに出力する
    '         ひな形のシート strSheetName を 1 ページとし、1 ページに intPageLine 行ずつ入れる
    ' 返り値 :成功 0 / 失敗 -1
    Public Function DGV2EXCEL(ByVal xlsCtrl As VBReport.XlsReportCtrl.XlsReportCtrl, ByVal dgv As DataGridView, _
                              ByVal strTemplate As String, ByVal strSheetName As String, ByVal intPageLine As Integer) As Integer
        ' The name is the sheet name followed by yyyyMMdd-HHmmss, placed in the program folder, so
        ' two reports made in the same second get the same name.
        Dim strOutFile As String = Get_AppPath2() & "\" & strSheetName & DateTime.Now.ToString("yyyyMMdd-HHmmss") & ".xls"
        Try
            xlsCtrl.ReportStart(strTemplate, strSheetName)
            ' An empty grid starts no page, but ReportEnd still writes a file.
            For intRow As Integer = 0 To dgv.Rows.Count - 1
                ' With intPageLine 59, grid row 59 gives 59 Mod 59 = 0 and starts page 2. An
                ' intPageLine of 0 throws DivideByZeroException, which the Catch reports as a
                ' failure.
                If intRow Mod intPageLine = 0 Then
                    ' 改ページ: 表題と見出し
                    xlsCtrl.PageStart()
                    xlsCtrl.SetCell(0, 0, strViewCaption)
                    For intCol As Integer = 0 To dgv.Columns.Count - 1
                        xlsCtrl.SetCell(1, intCol, dgv.Columns(intCol).HeaderText)
                    Next
                End If
                For intCol As Integer = 0 To dgv.Columns.Count - 1
                    ' Mod binds tighter than +, so data goes to sheet rows 2 through intPageLine +
                    ' 1 below the caption row and the header row.
                    xlsCtrl.SetCell(2 + intRow Mod intPageLine, intCol, Convert.ToString(dgv.Rows(intRow).Cells(intCol).FormattedValue))
                Next
            Next
            xlsCtrl.ReportEnd(strOutFile)
        Catch ex As Exception
            MessageBox.Show("帳票の出力に失敗しました。" & vbCrLf & ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return -1
        End Try
        ' The message carries the full output path in front of the fixed suffix.
        MessageBox.Show(strOutFile & "で出力しました。", "帳票出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return 0
    End Function
End Module
