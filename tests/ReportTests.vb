Imports System.Linq
Imports System.Text.RegularExpressions

''' <summary>
''' F5 表示, F6 即印字, F7 ＰＤＦ: the report that mFrmRptPrint makes from the extraction,
''' whose detail lines are the CSV rows of the same data.
''' </summary>
Public Class ReportTests
    Inherits ProgramTest

    Private ReadOnly mstrCsv As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2222_report.csv")
    Private ReadOnly mstrPdf As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2222_report.pdf")

    ''' <summary>Sales and customers of two stores on 2025/06/18 and a year earlier.</summary>
    Private Sub LoadSales()
        ResetSales()
        For Each intYmd As Integer In {20250618, 20240618}
            Sql("INSERT INTO urtzm (uriymd, tenpo, kykso, kosu, urkei, unebik, sori) VALUES " &
                "(@p0, 1, 1, 37, 9000, 100, 2500), (@p0, 1, 2, 13, 3000, 0, 900), (@p0, 2, 1, 20, 5000, 50, 1000)", intYmd)
            Sql("INSERT INTO kyaku (uriymd, tenpo, kykso, regi, ksuu) VALUES (@p0, 1, 1, 1, 12), (@p0, 1, 2, 1, 4), (@p0, 2, 1, 1, 8)", intYmd)
        Next
    End Sub

    ''' <summary>Chooses 月次 around 2025/06/18 and presses the key.</summary>
    Private Shared Sub Press(ByVal dlg As Frmプリント範囲.mFrmプリント範囲, ByVal key As Keys)
        dlg.rbn2_3.Checked = True
        EnterText(dlg.txt日付From, "2025/06/18")
        PressKey(dlg, key)
    End Sub

    ''' <summary>Writes the CSV with F8 and returns its data rows.</summary>
    Private Function CsvRows(ByVal dlg As Frmプリント範囲.mFrmプリント範囲) As String()
        SaveAs = mstrCsv
        Press(dlg, Keys.F8)
        Return IO.File.ReadAllLines(mstrCsv, ShiftJis).Skip(3).ToArray()
    End Function

    ''' <summary>pdftotext's lines of a PDF with the spaces between words made single.</summary>
    Private Shared Function PdfLines(ByVal strFile As String) As String()
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {
                                               .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim strText As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strText.Split(CChar(vbLf)).Select(Function(s) Regex.Replace(s, "\s+", " ").Trim()).ToArray()
        End Using
    End Function

    ''' <summary>A CSV row as pdftotext shows it: the values with single spaces between them.</summary>
    Private Shared Function AsPdfLine(ByVal strRow As String) As String
        Return Regex.Replace(strRow.Replace(",", " "), "\s+", " ").Trim()
    End Function

    <Fact>
    Public Sub F5ShowsTheReportInAViewer_WithOneLinePerCsvRow()
        LoadSales()
        Dim lstCsv() As String = Nothing
        Dim lstLines As List(Of String) = Nothing
        Answer(Of mFrmRptPrint)(Sub(frm)
                                    ' The texts of the first page, line by line (top to bottom, left to right).
                                    lstLines = frm.Viewer1.Document.Pages(0).Items.GroupBy(Function(x) x.Top).OrderBy(Function(g) g.Key).
                                        Select(Function(g) String.Join(",", g.OrderBy(Function(x) x.Left).Select(Function(x) x.Text))).ToList()
                                    frm.Close()
                                End Sub)
        RunProgram(Sub(dlg)
                       lstCsv = CsvRows(dlg)
                       Press(dlg, Keys.F5)
                   End Sub)

        Assert.Equal({"客 層 別 売 上 詳 細 表," & Format(Today, "yyyy/MM/dd"), "1 頁", "月次　2025/06/01 ～ 2025/06/30",
                      "売上数量,売上客数,売上金額,粗利益",
                      "店舗,,客層,,売上数量,客点数,構成比,前年対比,客数,構成比,前年対比,売上金額,客単価,点単価,構成比,値引金額,前年対比,粗利額,粗利率,構成比,前年対比"},
                     lstLines.Take(5))
        Assert.Equal(5, lstCsv.Length)                                          '3 rows and 2 店舗合計 rows
        Assert.Equal(lstCsv, lstLines.Skip(5).Select(Function(s) s & ","))
    End Sub

    <Fact>
    Public Sub F6PrintsToTheDefaultPrinter_AndShowsMessage25()
        LoadSales()
        ' The printer stand-in (stubs/printer/setup.sh): cups-pdf writes root's jobs into ~/PDF.
        Dim strOut As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim dtmStart As Date = Now.AddSeconds(-1)
        Dim lstCsv() As String = Nothing
        Dim strMsg As String = Nothing
        Dim blnFocus As Boolean
        RunProgram(Sub(dlg)
                       lstCsv = CsvRows(dlg)
                       ' As when a person presses the key: the dialog is the active form.
                       FocusForm(dlg)
                       Assert.Same(dlg, Form.ActiveForm)
                       Press(dlg, Keys.F6)
                       strMsg = dlg.CntFP.mcntFPstrMsg
                       ' Keys reach the dialog only through a control of it that has the focus.
                       blnFocus = dlg.ContainsFocus
                   End Sub)
        Assert.Equal("印刷が終了しました。", strMsg)
        Assert.True(blnFocus)

        Dim strFile As String = Nothing
        For i As Integer = 1 To 60
            If IO.Directory.Exists(strOut) Then
                strFile = New IO.DirectoryInfo(strOut).GetFiles("*.pdf").Where(Function(f) f.LastWriteTime >= dtmStart).
                    Select(Function(f) f.FullName).FirstOrDefault()
            End If
            If strFile IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(strFile)
        ' cups-pdf may still be writing it: wait until its size stops changing.
        Dim lngSize As Long = -1
        While lngSize <> New IO.FileInfo(strFile).Length
            lngSize = New IO.FileInfo(strFile).Length
            Threading.Thread.Sleep(1000)
        End While
        Dim lstLines() As String = PdfLines(strFile)
        Assert.Contains("月次 2025/06/01 ～ 2025/06/30", lstLines)
        Assert.Equal(lstCsv.Select(AddressOf AsPdfLine), lstLines.Where(Function(s) lstCsv.Select(AddressOf AsPdfLine).Contains(s)))
    End Sub

    <Fact>
    Public Sub F7WritesThePdfToTheChosenFile_ACancelledSaveWritesNothingAndShowsMessage23()
        LoadSales()
        IO.File.Delete(mstrPdf)
        Dim lstCsv() As String = Nothing
        Dim strMsg As String = Nothing
        Dim blnWritten As Boolean
        RunProgram(Sub(dlg)
                       lstCsv = CsvRows(dlg)
                       SaveAs = Nothing
                       Press(dlg, Keys.F7)
                       strMsg = dlg.CntFP.mcntFPstrMsg
                       blnWritten = IO.File.Exists(mstrPdf)
                       SaveAs = mstrPdf
                       Press(dlg, Keys.F7)
                   End Sub)
        Assert.Equal("ＰＤＦの書出しを中止しました。", strMsg)
        Assert.False(blnWritten)

        Dim lstLines() As String = PdfLines(mstrPdf)
        Assert.Contains("客 層 別 売 上 詳 細 表 " & Format(Today, "yyyy/MM/dd"), lstLines)
        Assert.Contains("月次 2025/06/01 ～ 2025/06/30", lstLines)
        Assert.Equal(lstCsv.Select(AddressOf AsPdfLine), lstLines.Where(Function(s) lstCsv.Select(AddressOf AsPdfLine).Contains(s)))
    End Sub

End Class
