'//=====================================================================================
'// Stand-in for the report engine (ActiveReports): only what mFrmRptPrint and its report
'// use. Run lays the page header and one detail band per fetched record out into pages of
'// text (positions in inches); the document prints them through System.Drawing.Printing
'// to the named printer, the viewer control paints them, and PdfExport (below) writes them
'// through PDFsharp.
'//=====================================================================================
Imports System.Drawing.Printing

Namespace ActiveReports

    ''' <summary>
    ''' 文字の揃え
    ''' </summary>
    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    ''' <summary>
    ''' 帳票の文字項目（位置・幅はセクション内のインチ、文字の大きさはポイント）
    ''' </summary>
    Public Class TextBox
        ''' <summary>
        ''' Text boxes here carry no font of their own and every item is drawn in IPA Gothic at its
        ''' FontSize, whereas an ActiveReports TextBox has its own Font property that rendering and
        ''' export use.
        ''' </summary>
        Public Text As String = ""
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public FontSize As Single = 7
        Public Alignment As TextAlignment = TextAlignment.Left
    End Class

    ''' <summary>
    ''' セクション：配置する直前に Format が起きる
    ''' </summary>
    Public Class Section
        Public Height As Single
        Public ReadOnly Controls As New List(Of TextBox)
        Public Event Format As EventHandler

        Friend Sub subFormat(ByVal sender As Object)
            RaiseEvent Format(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class FetchEventArgs
        Inherits EventArgs
        Public EOF As Boolean
    End Class

    ''' <summary>
    ''' 用紙（A4）・向き・余白（インチ）
    ''' </summary>
    Public Class PageSettings
        ''' <summary>
        ''' Paper here is always A4 and one Margin value serves all four sides, whereas
        ''' ActiveReports PageSettings lets the paper size be chosen and keeps separate left, right,
        ''' top and bottom margins.
        ''' </summary>
        Public Landscape As Boolean
        Public Margin As Single = 0.4
        Public ReadOnly Property PaperWidth As Single
            Get
                Return If(Landscape, 11.69F, 8.27F)
            End Get
        End Property
        Public ReadOnly Property PaperHeight As Single
            Get
                Return If(Landscape, 8.27F, 11.69F)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' ページ上に置かれた文字（位置はページのインチ）
    ''' </summary>
    Public Class PageText
        Public Text As String
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public FontSize As Single
        Public Alignment As TextAlignment

        ''' <summary>
        ''' 揃えに合わせた文字の左端（インチ）。IPA ゴシックは等幅で、半角は文字の大きさの半分、
        ''' 全角は文字の大きさの幅
        ''' </summary>
        Public Function fncTextLeft() As Single
            ' The width is estimated from the Shift_JIS byte count, assuming a monospaced font,
            ' where ActiveReports lays text out with the control's own font metrics. For example,
            ' 10 half-width characters at 7 pt come to 10 * 7 / 2 / 72 ≈ 0.49 inch.
            Dim sng幅 As Single = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Text) * FontSize / 2 / 72
            Select Case Alignment
                Case TextAlignment.Right
                    Return Left + Width - sng幅
                Case TextAlignment.Center
                    Return Left + (Width - sng幅) / 2
            End Select
            Return Left
        End Function
    End Class

    Public Class Page
        Public Width As Single
        Public Height As Single
        Public ReadOnly Items As New List(Of PageText)

        ''' <summary>
        ''' ページを描く。sng単位 は g の１インチあたりの単位数、sng倍率 は文字の倍率。
        ''' Mono の印刷は枠や単位を指定した文字を描かないので、左端の点に描く
        ''' </summary>
        Public Sub subDraw(ByVal g As Graphics, ByVal sng単位 As Single, ByVal sng倍率 As Single)
            ' 英数字だけの文字を先に描く。Mono の印刷（cairo の PostScript）は同じ名前の欧文・和文の
            ' ２つのフォントを作り、和文を先に使うと cups-pdf（Ghostscript）が欧文を Type 3 にして
            ' PDF の文字が読めなくなる
            For Each item As PageText In Items.OrderBy(Function(x) System.Text.RegularExpressions.Regex.IsMatch(x.Text, "[^\x20-\x7E]"))
                Using fnt As New Font(SectionDocument.FontName, item.FontSize * sng倍率, GraphicsUnit.Point)
                    g.DrawString(item.Text, fnt, Brushes.Black, item.fncTextLeft() * sng単位, item.Top * sng単位)
                End Using
            Next
        End Sub
    End Class

    Public Class Printer
        Public PrinterName As String = ""
    End Class

    ''' <summary>
    ''' Run で作られたページ
    ''' </summary>
    Public Class SectionDocument
        Public Const FontName As String = "IPAGothic"
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Printer As New Printer
        Public Landscape As Boolean

        ''' <summary>
        ''' Printer.PrinterName（空ならば通常使うプリンター）へ全ページを印刷する
        ''' </summary>
        Public Sub Print()
            Dim intPage As Integer = 0
            Using doc As New PrintDocument
                If Printer.PrinterName <> "" Then
                    doc.PrinterSettings.PrinterName = Printer.PrinterName
                End If
                doc.PrintController = New StandardPrintController
                doc.DefaultPageSettings.Landscape = Landscape
                doc.DefaultPageSettings.PaperSize = New PaperSize("A4", 827, 1169)
                AddHandler doc.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        ' 単位はポイント。Mono の印刷（libgdiplus の PostScript）は文字の大きさを
                        ' 96dpi の画素として描くので 72/96 にする
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        Pages(intPage).subDraw(e.Graphics, 72, If(Type.GetType("Mono.Runtime") Is Nothing, 1, 0.75F))
                        intPage = intPage + 1
                        e.HasMorePages = intPage < Pages.Count
                    End Sub
                doc.Print()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' セクション帳票：Run で FetchData が EOF を返すまで明細を並べ、ページが一杯になると
    ''' 改ページしてページヘッダーを置く
    ''' </summary>
    Public Class SectionReport
        Public WithEvents PageHeader As New Section
        Public WithEvents Detail As New Section
        Public ReadOnly PageSettings As New PageSettings
        Public ReadOnly Document As New SectionDocument
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Private mintPageNumber As Integer
        Private msngY As Single

        Public ReadOnly Property PageNumber As Integer
            Get
                Return mintPageNumber
            End Get
        End Property

        ''' <summary>
        ''' Only FetchData and the Format events of the page header and detail sections fire here,
        ''' with no page footer, groups or ReportStart, DataInitialize and ReportEnd events as in an
        ''' ActiveReports SectionReport.
        ''' </summary>
        Public Sub Run()
            Document.Pages.Clear()
            Document.Landscape = PageSettings.Landscape
            mintPageNumber = 0
            subNewPage()
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then
                    Exit Do
                End If
                Detail.subFormat(Me)
                If msngY + Detail.Height > PageSettings.PaperHeight - PageSettings.Margin Then
                    subNewPage()
                End If
                subPlace(Detail)
            Loop
        End Sub

        Private Sub subNewPage()
            mintPageNumber = mintPageNumber + 1
            Document.Pages.Add(New Page With {.Width = PageSettings.PaperWidth, .Height = PageSettings.PaperHeight})
            msngY = PageSettings.Margin
            PageHeader.subFormat(Me)
            subPlace(PageHeader)
        End Sub

        Private Sub subPlace(ByVal sec As Section)
            For Each txt As TextBox In sec.Controls
                Document.Pages(Document.Pages.Count - 1).Items.Add(New PageText With {
                    .Text = txt.Text, .Left = PageSettings.Margin + txt.Left, .Top = msngY + txt.Top,
                    .Width = txt.Width, .FontSize = txt.FontSize, .Alignment = txt.Alignment})
            Next
            msngY = msngY + sec.Height
        End Sub
    End Class

    ''' <summary>
    ''' ページを表示するビューア（前頁・次頁）
    ''' </summary>
    Public Class Viewer
        Inherits UserControl

        Private mdoc As SectionDocument
        Private mintPage As Integer
        Private WithEvents mbtn前頁 As New ToolStripButton("前頁")
        Private WithEvents mbtn次頁 As New ToolStripButton("次頁")
        Private mlbl頁 As New ToolStripLabel
        Private WithEvents mpnl As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.Gray}

        Public Sub New()
            Dim bar As New ToolStrip
            bar.Items.AddRange(New ToolStripItem() {mbtn前頁, mbtn次頁, mlbl頁})
            Controls.Add(mpnl)
            Controls.Add(bar)
        End Sub

        Public Property Document As SectionDocument
            Get
                Return mdoc
            End Get
            Set(ByVal value As SectionDocument)
                mdoc = value
                subPage(0)
            End Set
        End Property

        Private Sub subPage(ByVal intPage As Integer)
            mintPage = Math.Max(0, Math.Min(intPage, mdoc.Pages.Count - 1))
            mlbl頁.Text = (mintPage + 1) & " / " & mdoc.Pages.Count
            mpnl.Invalidate()
        End Sub

        Private Sub mbtn前頁_Click(sender As Object, e As EventArgs) Handles mbtn前頁.Click
            subPage(mintPage - 1)
        End Sub

        Private Sub mbtn次頁_Click(sender As Object, e As EventArgs) Handles mbtn次頁.Click
            subPage(mintPage + 1)
        End Sub

        Private Sub mpnl_Resize(sender As Object, e As EventArgs) Handles mpnl.Resize
            mpnl.Invalidate()
        End Sub

        ''' <summary>
        ''' ページを枠の大きさに合わせて白い用紙に描く
        ''' </summary>
        Private Sub mpnl_Paint(sender As Object, e As PaintEventArgs) Handles mpnl.Paint
            If mdoc Is Nothing OrElse mdoc.Pages.Count = 0 Then
                Exit Sub
            End If
            Dim pg As Page = mdoc.Pages(mintPage)
            Dim sngScale As Single = Math.Min((mpnl.ClientSize.Width - 20) / (pg.Width * e.Graphics.DpiX),
                                              (mpnl.ClientSize.Height - 20) / (pg.Height * e.Graphics.DpiY))
            If sngScale <= 0 Then
                Exit Sub
            End If
            e.Graphics.TranslateTransform(10, 10)
            e.Graphics.FillRectangle(Brushes.White, 0, 0, pg.Width * e.Graphics.DpiX * sngScale, pg.Height * e.Graphics.DpiY * sngScale)
            pg.subDraw(e.Graphics, e.Graphics.DpiX * sngScale, sngScale)
        End Sub
    End Class

End Namespace

Namespace ActiveReports.Export.Pdf

    ''' <summary>
    ''' ページを PDF に書く（文字は IPA ゴシック）
    ''' </summary>
    Public Class PdfExport

        Private Const mstrFont As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"

        ''' <summary>
        ''' どの書体名にも IPA ゴシックを返すフォントリゾルバー
        ''' </summary>
        Private Class IPAフォント
            Implements PdfSharp.Fonts.IFontResolver

            Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
                Return New PdfSharp.Fonts.FontResolverInfo("IPAGothic")
            End Function

            Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
                Return IO.File.ReadAllBytes(mstrFont)
            End Function
        End Class

        Public Sub Export(ByVal document As ActiveReports.SectionDocument, ByVal filePath As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then
                PdfSharp.Fonts.GlobalFontSettings.FontResolver = New IPAフォント
            End If
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For Each pg As ActiveReports.Page In document.Pages
                    Dim pdfPage As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    pdfPage.Width = PdfSharp.Drawing.XUnit.FromInch(pg.Width)
                    pdfPage.Height = PdfSharp.Drawing.XUnit.FromInch(pg.Height)
                    Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)
                        For Each item As ActiveReports.PageText In pg.Items
                            Dim fnt As New PdfSharp.Drawing.XFont(ActiveReports.SectionDocument.FontName, item.FontSize)
                            gfx.DrawString(item.Text, fnt, PdfSharp.Drawing.XBrushes.Black,
                                           item.fncTextLeft() * 72, item.Top * 72, PdfSharp.Drawing.XStringFormats.TopLeft)
                        Next
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub

    End Class

End Namespace
