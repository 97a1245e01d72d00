Option Strict Off
Option Explicit On

Imports ActiveReports
Imports ActiveReports.Export.Pdf

''' <summary>
''' 帳票出力（プレビュー・印刷・ＰＤＦ）：rptMT2222 を作り、gintPrintType で出力する
''' 1:プレビュー（ビューアで表示し、利用者が閉じる）
''' 2:印刷（gstrPrinterNm、空ならば通常使うプリンター）して閉じる
''' 3:ＰＤＦ（gobjCommDB.mstrCSV_Write_File_Name）を書いて閉じる
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Public mrptMT2222 As rptMT2222
    Public Viewer1 As Viewer

    Private Sub mFrmRptPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' frmMain stays Nothing when no mFrmMT2222 is open, and the report's FetchData calls
        ' fncCSV行データ作成 on it, so a main form must be open before this form loads.
        Dim frmMain As mFrmMT2222 = Nothing

        ' 明細の項目は開いているメイン画面の CSV 行作成で作る
        For Each frm As Form In Application.OpenForms
            ' If more than one is open, the last one found in Application.OpenForms is used.
            If TypeOf frm Is mFrmMT2222 Then
                frmMain = frm
            End If
        Next

        mrptMT2222 = New rptMT2222(frmMain)
        ' Run builds every page here in Load, before the Select, so the Document is complete
        ' whether it is shown, printed or exported.
        mrptMT2222.Run()

        Select Case gintPrintType
            Case 1
                ' Full-width and half-width spaces are both removed from gHeaderTitle for the
                ' window caption.
                Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
                ' 画面一杯に表示する（ウィンドウマネージャーがなくても）。Esc でも閉じる
                Me.StartPosition = FormStartPosition.Manual
                Me.Bounds = Screen.PrimaryScreen.WorkingArea
                Me.KeyPreview = True
                Viewer1 = New Viewer
                Viewer1.Dock = DockStyle.Fill
                Viewer1.Document = mrptMT2222.Document
                Me.Controls.Add(Viewer1)
            Case 2
                mrptMT2222.Document.Printer.PrinterName = gstrPrinterNm
                mrptMT2222.Document.Print()
            Case 3
                Dim objPdf As New PdfExport
                ' The PDF is written to the file name held for CSV output on gobjCommDB.
                objPdf.Export(mrptMT2222.Document, gobjCommDB.mstrCSV_Write_File_Name)
        End Select

    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' 印刷・ＰＤＦは Load で出力し終えているので閉じる（Mono は Load 中の Close で閉じず、
        ' 条件画面がアクティブな間は Close を受け付けないので、DialogResult を決めて隠す）
        If gintPrintType <> 1 Then
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Key presses reach the form ahead of the viewer only because KeyPreview is set in case 1; the
    ''' other modes are hidden in Shown.
    ''' </summary>
    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
