Option Strict Off
Option Explicit On

Imports ActiveReports

''' <summary>
''' 客層別売上詳細表（横 A4）
''' ページヘッダー：タイトル、期間名と期間、日付とページ、見出し（画面定義の帳票ヘッダー A～C）
''' 明細：gdtbMain の１行につき１行、CSV と同じ 21 項目（mFrmMT2222.fncCSV行データ作成）
''' </summary>
Public Class rptMT2222
    Inherits SectionReport

#Region "列定義"
    ''' <summary>半角１文字の幅（インチ、7 ポイント）</summary>
    Private Const msng桁幅 As Single = 0.05F
    ''' <summary>明細の行の高さ（インチ）</summary>
    Private Const msng行高 As Single = 0.14F

    ''' <summary>
    ''' 明細 21 列の桁数（CSV の列順）
    ''' </summary>
    Private Shared ReadOnly mint桁() As Integer =
        {5, 16, 4, 12, 9, 7, 7, 8, 8, 7, 8, 12, 8, 8, 7, 10, 8, 11, 7, 7, 8}

    ''' <summary>
    ''' 列の見出し：帳票ヘッダー行（1:A 2:B 3:C）× 100 ＋ 項目番号。0 は見出し「店舗」
    ''' B・C 行は２段見出し（上段 B、下段 C）の並び、A 行の 1～4 は列グループ名
    ''' </summary>
    Private Shared ReadOnly mint見出し() As Integer =
        {0, 0, 301, 0, 202, 203, 303, 302, 204, 305, 304, 206, 207, 208, 308, 122, 306, 209, 210, 310, 309}

    ''' <summary>
    ''' 列グループ（売上数量・売上客数・売上金額・粗利益）の先頭列と列数。名称は A 行の 1～4
    ''' </summary>
    Private Shared ReadOnly mintグループ先頭() As Integer = {4, 8, 11, 17}
    Private Shared ReadOnly mintグループ列数() As Integer = {4, 3, 6, 4}
#End Region

    ''' <summary>
    ''' Supplies fncCSV行データ作成 for each detail row; it is Nothing if no main form was open.
    ''' </summary>
    Private mfrmMain As mFrmMT2222
    ''' <summary>
    ''' Index of the next gdtbMain row to print; starts at 0 and advances by one per detail record.
    ''' </summary>
    Private mintRow As Integer
    ''' <summary>
    ''' The constructor replaces this instance with the header box it adds, so PageHeader_Format
    ''' updates the box that is actually on the page.
    ''' </summary>
    Private mlbl頁 As New ActiveReports.TextBox
    ''' <summary>
    ''' Twenty-one boxes, one per CSV column, reused for every row.
    ''' </summary>
    Private mtxt明細(20) As ActiveReports.TextBox

    Public Sub New(ByVal frmMain As mFrmMT2222)

        ' sng左(i) is the left edge of column i and sng左(21) the right edge of the last column;
        ' sng左(0) stays 0.
        Dim sng左(21) As Single
        Dim intI As Integer
        Dim sng幅 As Single

        mfrmMain = frmMain
        PageSettings.Landscape = True
        ' Printable width, used to centre the title and right-align the date and page number.
        sng幅 = PageSettings.PaperWidth - PageSettings.Margin * 2

        For intI = 0 To 20
            ' Each column takes its digit count plus one spare character: column 0 has 5, so
            ' (5+1)*0.05 puts column 1 at 0.30 in; column 1 has 16, so column 2 starts at
            ' 0.30+0.85 = 1.15 in.
            sng左(intI + 1) = sng左(intI) + (mint桁(intI) + 1) * msng桁幅
        Next intI

        'ページヘッダー
        With PageHeader
            .Height = 0.95F
            .Controls.Add(New ActiveReports.TextBox With {.Text = gHeaderTitle, .Width = sng幅, .FontSize = 14, .Alignment = TextAlignment.Center})
            .Controls.Add(New ActiveReports.TextBox With {.Text = fnc期間名称() & "　" & fnc期間範囲(), .Top = 0.35F, .Width = 4, .FontSize = 9})
            .Controls.Add(New ActiveReports.TextBox With {.Text = Format(Now, "yyyy/MM/dd"), .Left = sng幅 - 2, .Width = 2, .FontSize = 8, .Alignment = TextAlignment.Right})
            mlbl頁 = New ActiveReports.TextBox With {.Left = sng幅 - 2, .Top = 0.15F, .Width = 2, .FontSize = 8, .Alignment = TextAlignment.Right}
            .Controls.Add(mlbl頁)

            For intI = 0 To 3
                ' A group heading runs from its first column's left edge to the left edge of the
                ' column after it: group 0 starts at 4 with 4 columns, so it spans sng左(4) to
                ' sng左(8).
                .Controls.Add(New ActiveReports.TextBox With {.Text = fnc見出し(1, intI + 1), .Left = sng左(mintグループ先頭(intI)), .Top = 0.6F,
                    .Width = sng左(mintグループ先頭(intI) + mintグループ列数(intI)) - sng左(mintグループ先頭(intI)), .Alignment = TextAlignment.Center})
            Next intI
            For intI = 0 To 20
                ' The code is split as row = value \ 100 and item = value Mod 100: 301 gives row
                ' 3, item 1, and 122 gives row 1, item 22. A zero gives "店舗" in column 0 and a
                ' blank elsewhere.
                .Controls.Add(New ActiveReports.TextBox With {.Text = If(mint見出し(intI) = 0, If(intI = 0, "店舗", ""), fnc見出し(mint見出し(intI) \ 100, mint見出し(intI) Mod 100)),
                    .Left = sng左(intI), .Top = 0.76F, .Width = mint桁(intI) * msng桁幅, .Alignment = fnc揃え(intI)})
            Next intI
        End With

        '明細
        Detail.Height = msng行高
        For intI = 0 To 20
            ' The box is one character narrower than the column spacing, which leaves a gap
            ' between columns. It uses the same alignment as the column heading.
            mtxt明細(intI) = New ActiveReports.TextBox With {.Left = sng左(intI), .Width = mint桁(intI) * msng桁幅, .Alignment = fnc揃え(intI)}
            Detail.Controls.Add(mtxt明細(intI))
        Next intI

    End Sub

    ''' <summary>
    ''' 名称の列（店舗名称・客層名称）は左寄せ、ほかは右寄せ
    ''' </summary>
    Private Function fnc揃え(ByVal intCol As Integer) As TextAlignment
        If intCol = 1 Or intCol = 3 Then
            Return TextAlignment.Left
        End If
        Return TextAlignment.Right
    End Function

    ''' <summary>
    ''' 帳票ヘッダー行 intRow の項目 intNo の名称（前後の空白なし）
    ''' </summary>
    Private Function fnc見出し(ByVal intRow As Integer, ByVal intNo As Integer) As String
        Dim objData As Object = gudt帳票ヘッダー項目Data(intRow)
        ' The field is looked up by name as mstrHeaderNm plus intNo, so intNo must match an
        ' existing field; GetField returns Nothing for any other number, and the GetValue call
        ' then fails.
        Dim strName As String = CStr(GetType(Frmプリント範囲.帳票ヘッダー項目Data).GetField("mstrHeaderNm" & intNo).GetValue(objData))
        If strName Is Nothing Then
            Return ""
        End If
        ' Both half-width and full-width spaces are removed from each end.
        Return strName.Trim(" "c, "　"c)
    End Function

    ''' <summary>
    ''' 期間名（CSV のタイトル行と同じ）
    ''' </summary>
    Private Function fnc期間名称() As String
        ' Any other value of gintRbnFlag2 gives an empty name.
        Select Case gintRbnFlag2
            Case 1
                Return "日次"
            Case 2
                Return "週"
            Case 3
                Return "月次"
            Case 4
                Return "4半期"
            Case 5
                Return "年次"
            Case 6
                Return "期間"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' 今年度の抽出期間（Fncデータ取得実行 と同じく条件画面の日付から求める）
    ''' </summary>
    Private Function fnc期間範囲() As String

        Dim lng開始 As Long
        Dim lng終了 As Long

        With gobj日付管理
            ' Removing the slashes turns the dialog text into a yyyymmdd integer.
            .mintStartDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
            .mintEndDate = .mintStartDate
            ' Both calls run after the start and end dates are set; the Select below then reads
            ' the week, month, quarter and year fields of gobj日付管理.
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            Select Case gintRbnFlag2
                Case 1
                    lng開始 = .mintStartDate
                    lng終了 = .mintStartDate
                Case 2
                    lng開始 = .mintStart週日付
                    lng終了 = .mintEnd週日付
                Case 3
                    lng開始 = .mintStart月日付
                    lng終了 = .mintEnd月日付
                Case 4
                    lng開始 = .mintStart４半日付
                    lng終了 = .mintEnd４半日付
                Case 5
                    lng開始 = .mintStart年日付
                    lng終了 = .mintEnd年日付
                Case 6
                    lng開始 = .mintStartDate
                    ' Only the period mode takes its end date from the dialog's To box.
                    lng終了 = CLng(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
            End Select
        End With

        ' The "0000/00/00" pattern puts the slashes back into each yyyymmdd number. An unmatched
        ' mode leaves both values 0.
        Return Format(lng開始, "0000/00/00") & " ～ " & Format(lng終了, "0000/00/00")

    End Function

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As EventArgs) Handles PageHeader.Format
        ' PageNumber holds the page being formatted, so each page shows its own number.
        mlbl頁.Text = PageNumber & " 頁"
    End Sub

    ''' <summary>
    ''' gdtbMain の次の行を CSV と同じ項目にして明細へ入れる
    ''' </summary>
    Private Sub rptMT2222_FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs) Handles MyBase.FetchData

        Dim strData() As String
        Dim intI As Integer

        ' Setting EOF ends the detail loop, so an empty gdtbMain gives headers with no rows.
        If mintRow >= gdtbMain.Rows.Count Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' Each comma-separated piece goes into the column with the same index.
        strData = Split(mfrmMain.fncCSV行データ作成(gdtbMain.Rows(mintRow)), ",")
        For intI = 0 To 20
            ' A short line leaves the remaining columns blank, and pieces beyond the 21st are
            ' dropped.
            mtxt明細(intI).Text = If(intI < strData.Length, strData(intI), "")
        Next intI
        mintRow = mintRow + 1

    End Sub

End Class
