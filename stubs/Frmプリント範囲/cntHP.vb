'//=====================================================================================
'// Stand-in for the header control (cntHP) of the suite's shared print-range dialog:
'// title, product name and version, store, terminal, staff and printer.
'//=====================================================================================
Namespace Frmプリント範囲

    ''' <summary>
    ''' ヘッダー部
    ''' </summary>
    Public Class cntHP
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' 0:タイトル 1:商品名 2:バージョン 3～10:店舗・端末・担当者の見出しと値 11:プリンター
        ''' </summary>
        Public mcntHP_NAME(11) As String

        Private mlblTitle As New Label
        Private mlbl商品 As New Label
        Private mlbl情報 As New Label
        Private mlblプリンター As New Label

        Public Sub New()
            Me.Height = 84
            Me.BackColor = Color.FromArgb(0, 64, 128)
            Me.ForeColor = Color.White

            mlblTitle.Dock = DockStyle.Fill
            mlblTitle.TextAlign = ContentAlignment.MiddleCenter
            mlblTitle.Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)

            mlbl商品.Dock = DockStyle.Top
            mlbl商品.Height = 20
            mlbl商品.Padding = New Padding(6, 4, 0, 0)

            Dim pnl下 As New Panel
            pnl下.Dock = DockStyle.Bottom
            pnl下.Height = 22
            mlbl情報.Dock = DockStyle.Fill
            mlbl情報.Padding = New Padding(6, 0, 0, 0)
            mlbl情報.TextAlign = ContentAlignment.MiddleLeft
            mlblプリンター.Dock = DockStyle.Right
            mlblプリンター.AutoSize = True
            mlblプリンター.Padding = New Padding(0, 4, 6, 0)
            pnl下.Controls.Add(mlbl情報)
            pnl下.Controls.Add(mlblプリンター)

            Me.Controls.Add(mlblTitle)
            Me.Controls.Add(mlbl商品)
            Me.Controls.Add(pnl下)
        End Sub

        ''' <summary>
        ''' 表示名称を消去する
        ''' </summary>
        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
        End Sub

        ''' <summary>
        ''' 表示名称を表示する
        ''' </summary>
        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0) & ""
            mlbl商品.Text = mcntHP_NAME(1) & "  " & mcntHP_NAME(2)
            mlbl情報.Text = mcntHP_NAME(3) & mcntHP_NAME(4) & "   " & mcntHP_NAME(5) & mcntHP_NAME(6) & "   " &
                            mcntHP_NAME(7) & mcntHP_NAME(8) & "   " & mcntHP_NAME(9) & mcntHP_NAME(10)
            mlblプリンター.Text = mcntHP_NAME(11) & ""
        End Sub

    End Class

End Namespace
