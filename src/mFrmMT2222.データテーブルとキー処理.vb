' Builds the keyed in-memory tables that a cross-tab report is totalled into, adds fetched amounts
' and customer counts to them, and carries out the action requested by gFrmプリント範囲: settings,
' preview, print, PDF or CSV. The setup routines define DataTables whose numeric columns default
' to 0. They then add expression columns that mirror every D_ and ZD_ column under period
' prefixes. Totalling runs through the shared gItemData: one source row's values are loaded into
' it, the target row is looked up by key, and the amounts are either added to that row or to the
' zero defaults of a new keyed row. Output paths run only after the error check and the data fetch
' both return True.
Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

#Region "サブルーチン"

    '----------------------------------------------------------------------------
    ' 機能      : データテーブルの内容をデータセットテーブルに書き込む処理
    ' 
    ' 返り値    : なし
    ' 
    ' 機能説明  : 
    ' 
    ' 備考      : 
    '----------------------------------------------------------------------------
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        ' intType 1 adds the amounts held in gItemData to the current-period D_ columns and 2 adds
        ' them to the prior-period ZD_ columns; any other value changes nothing. The prior period
        ' has no NEBIKI column, so decNebiki is totalled only for type 1.
        Select Case intType

            Case 1
                '今期ﾃﾞｰﾀ
                rowFind.Item("D_KOSU") = CDec(rowFind.Item("D_KOSU")) + gItemData.decKosu
                rowFind.Item("D_URKEI") = CDec(rowFind.Item("D_URKEI")) + gItemData.decUrkei
                rowFind.Item("D_NEBIKI") = CDec(rowFind.Item("D_NEBIKI")) + gItemData.decNebiki
                rowFind.Item("D_SORI") = CDec(rowFind.Item("D_SORI")) + gItemData.decArari

            Case 2
                '前期ﾃﾞｰﾀ
                rowFind.Item("ZD_KOSU") = CDec(rowFind.Item("ZD_KOSU")) + gItemData.decKosu
                rowFind.Item("ZD_URKEI") = CDec(rowFind.Item("ZD_URKEI")) + gItemData.decUrkei
                rowFind.Item("ZD_SORI") = CDec(rowFind.Item("ZD_SORI")) + gItemData.decArari

        End Select

    End Sub

    ''' <summary>
    ''' Creates the store row for gItemData.intTenpo and adds the amounts to its 0 defaults before
    ''' Rows.Add, so the row enters the table complete. Rows.Add raises a ConstraintException if
    ''' that TENPO already exists, so this may only be called when no row for the store exists yet.
    ''' </summary>
    Private Sub subTenpoTotal_Insert(ByVal intType As Integer)

        Dim rowNew As DataRow   'データロウオブジェクト
        rowNew = gdtbTenpoTotal.NewRow()
        rowNew.Item("TENPO") = gItemData.intTenpo
        '更新処理
        subTenpoTotal_Update(intType, rowNew)
        gdtbTenpoTotal.Rows.Add(rowNew)

    End Sub

    ''' <summary>
    ''' Only current-period amounts are totalled per store; intType 2 or any other value leaves the
    ''' row unchanged, and this table has no ZD_ columns to receive them.
    ''' </summary>
    Private Sub subTenpoTotal_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case 1
                '今期ﾃﾞｰﾀ
                rowFind.Item("D_KOSU") = CDec(rowFind.Item("D_KOSU")) + gItemData.decKosu
                rowFind.Item("D_URKEI") = CDec(rowFind.Item("D_URKEI")) + gItemData.decUrkei
                rowFind.Item("D_SORI") = CDec(rowFind.Item("D_SORI")) + gItemData.decArari

        End Select

    End Sub

    '----------------------------------------------------------------------------
    ' 機能      : クロス作表用データテーブル定義
    ' 
    ' 返り値    : なし
    ' 
    ' 機能説明  : 
    ' 
    ' 備考      : 
    '----------------------------------------------------------------------------
    Private Sub subMainDataTable_Set()

        ' Clear removes rows only, and Columns.Add raises an exception for a name already present,
        ' so the table must start without these columns.
        gdtbMain.Clear()

        Dim colKey(1) As DataColumn

        colKey(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        colKey(1) = gdtbMain.Columns.Add("KYKSO", GetType(System.Int32))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("KYKSO").DefaultValue = 0
        ' TENPO and KYKSO form a composite key, so Rows.Find takes a two-element array in that
        ' order and each store/segment pair can hold only one row.
        gdtbMain.PrimaryKey = colKey
        gdtbMain.Columns.Add("NAME", GetType(System.String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        ' Each amount column defaults to 0, so a row from NewRow can be totalled with CDec(value)
        ' + amount straight away.
        gdtbMain.Columns.Add("D_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("D_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("D_URKEI", GetType(System.Decimal))
        gdtbMain.Columns("D_URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("D_NEBIKI", GetType(System.Decimal))
        gdtbMain.Columns("D_NEBIKI").DefaultValue = 0
        gdtbMain.Columns.Add("D_SORI", GetType(System.Decimal))
        gdtbMain.Columns("D_SORI").DefaultValue = 0

        gdtbMain.Columns.Add("ZD_KOSU", GetType(System.Decimal))
        gdtbMain.Columns("ZD_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_URKEI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("ZD_SORI", GetType(System.Decimal))
        gdtbMain.Columns("ZD_SORI").DefaultValue = 0
        ' Called last so that it sees the seven D_/ZD_ columns above; it adds 7 × 5 = 35 mirror
        ' columns.
        sub期間列_Set(gdtbMain)

    End Sub

    ''' <summary>
    ''' Uses the same composite TENPO/KYKSO key as gdtbMain and holds customer counts; KYKSO 9999
    ''' and TENPO 99999 are the total rows filled by subdtbDataTable_To_dtbKyaku.
    ''' </summary>
    Private Sub subKyakuDataTable_Set()

        gdtbkyaku.Clear()

        Dim colKey(1) As DataColumn

        colKey(0) = gdtbkyaku.Columns.Add("TENPO", GetType(System.Int32))
        colKey(1) = gdtbkyaku.Columns.Add("KYKSO", GetType(System.Int32))
        gdtbkyaku.Columns("TENPO").DefaultValue = 0
        gdtbkyaku.Columns("KYKSO").DefaultValue = 0
        gdtbkyaku.PrimaryKey = colKey
        gdtbkyaku.Columns.Add("D_KYAKU", GetType(System.Decimal))
        gdtbkyaku.Columns("D_KYAKU").DefaultValue = 0
        gdtbkyaku.Columns.Add("ZD_KYAKU", GetType(System.Decimal))
        gdtbkyaku.Columns("ZD_KYAKU").DefaultValue = 0
        ' Adds 2 × 5 = 10 mirror columns, for example W_KYAKU and ZW_KYAKU.
        sub期間列_Set(gdtbkyaku)

    End Sub

    ''' <summary>
    ''' Keyed on TENPO alone, so it holds one row per store with current-period amounts only; the
    ''' mirror call adds 3 × 5 = 15 columns.
    ''' </summary>
    Private Sub subTenpoTotalDataTable_Set()

        gdtbTenpoTotal.Clear()

        Dim colKey(0) As DataColumn

        colKey(0) = gdtbTenpoTotal.Columns.Add("TENPO", GetType(System.Int32))
        gdtbTenpoTotal.Columns("TENPO").DefaultValue = 0
        gdtbTenpoTotal.PrimaryKey = colKey
        gdtbTenpoTotal.Columns.Add("D_KOSU", GetType(System.Decimal))
        gdtbTenpoTotal.Columns("D_KOSU").DefaultValue = 0
        gdtbTenpoTotal.Columns.Add("D_URKEI", GetType(System.Decimal))
        gdtbTenpoTotal.Columns("D_URKEI").DefaultValue = 0
        gdtbTenpoTotal.Columns.Add("D_SORI", GetType(System.Decimal))
        gdtbTenpoTotal.Columns("D_SORI").DefaultValue = 0
        sub期間列_Set(gdtbTenpoTotal)

    End Sub

    ''' <summary>
    ''' 抽出した期間の値は D_/ZD_ 列に集計されるが、週・月次・４半期・年次・期間の CSV は
    ''' W_/M_/K_/Y_/KK_(前年 ZW_/ZM_/ZK_/ZY_/ZKK_)の列を読むので、D_/ZD_ 列を写す式列を加える
    ''' </summary>
    Private Sub sub期間列_Set(ByVal dtb As DataTable)
        ' The count is taken before the loops, so the columns added inside them are not scanned
        ' again and only the original columns are mirrored.
        Dim intCnt As Integer = dtb.Columns.Count
        For Each strKikan As String In New String() {"W_", "M_", "K_", "Y_", "KK_"}
            For i As Integer = 0 To intCnt - 1
                If dtb.Columns(i).ColumnName.StartsWith("D_") Or dtb.Columns(i).ColumnName.StartsWith("ZD_") Then
                    ' Replace swaps the D_ inside either prefix. With "W_", D_KOSU becomes W_KOSU
                    ' and ZD_KOSU becomes ZW_KOSU; with "KK_" they become KK_KOSU and ZKK_KOSU.
                    ' The source name is the expression, so each new column reads its source value
                    ' and cannot be written to directly.
                    dtb.Columns.Add(dtb.Columns(i).ColumnName.Replace("D_", strKikan), dtb.Columns(i).DataType, dtb.Columns(i).ColumnName)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A code/name table keyed on the Int64 CD column; it gets no mirror columns.
    ''' </summary>
    Private Sub subKyakusouDataTable_Set()

        gdtbKyakusou.Clear()

        Dim colKey(0) As DataColumn

        colKey(0) = gdtbKyakusou.Columns.Add("CD", GetType(System.Int64))
        gdtbKyakusou.Columns("CD").DefaultValue = 0
        gdtbKyakusou.PrimaryKey = colKey

        gdtbKyakusou.Columns.Add("NM", GetType(System.String))
        gdtbKyakusou.Columns("NM").DefaultValue = ""

    End Sub

    ''' <summary>
    ''' Carries out one action e. The progress bar is reset to maximum 20 and current 0, and the
    ''' message is cleared, before any action runs.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim FrmPrint As New mFrmRptPrint
        Dim intPDFFileCheck As Integer
        Dim WF_設定 As FrmMT2222_設定
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20 ' パログレスバー最大値セット
            .CntFP.mcntFPintPbar(1) = 0  ' パログレスバー現在値セット
            .CntFP.cntsubFP_Disp(6)      ' パログレスバー表示・メッセージ消去
            .CntFP.mcntFPstrMsg = ""          ' メッセージ
            .CntFP.cntsubFP_Disp(5)      ' メッセージ表示

            ' Stores which of the six rbn2 buttons is checked as 1 to 6 in gintRbnFlag2; if none
            ' is checked, the earlier value is kept.
            If gFrmプリント範囲.rbn2_1.Checked = True Then
                gintRbnFlag2 = 1
            ElseIf gFrmプリント範囲.rbn2_2.Checked = True Then
                gintRbnFlag2 = 2
            ElseIf gFrmプリント範囲.rbn2_3.Checked = True Then
                gintRbnFlag2 = 3
            ElseIf gFrmプリント範囲.rbn2_4.Checked = True Then
                gintRbnFlag2 = 4
            ElseIf gFrmプリント範囲.rbn2_5.Checked = True Then
                gintRbnFlag2 = 5
            ElseIf gFrmプリント範囲.rbn2_6.Checked = True Then
                gintRbnFlag2 = 6
            End If

            Select Case e
                '=================================================================
                ' 前処理
                '=================================================================
                Case Ｆ.設定               ' 条件設定 
                    ' The dialog is modal, so the refresh below runs only after it closes.
                    WF_設定 = New FrmMT2222_設定
                    WF_設定.ShowDialog()
                    WF_設定.Dispose()
                    WF_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case Ｆ.終了               ' 処理終了
                    ' The form's glngIni担当者 is copied into the shared variable before the form is
                    ' closed.
                    glngIni担当者 = .glngIni担当者
                    .Close()

                    '=================================================================
                    'ﾌﾟﾚﾋﾞｭｰプリント（モデル）
                    '=================================================================
                Case Ｆ.開始
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            ' The preview, print and PDF paths set gintPrintType to 1, 2 or 3
                            ' respectively just before showing mFrmRptPrint modally.
                            gintPrintType = 1
                            FrmPrint.ShowDialog()
                            FrmPrint.Dispose()
                            FrmPrint = Nothing
                        End If
                    End If

                    '=================================================================
                    'プリント（モデル）
                    '=================================================================
                Case Ｆ.印刷
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            gintPrintType = 2
                            With gobjCommDB
                                ' Message 24 is shown before the modal print dialog and message 25
                                ' after it closes; Refresh makes the first one paint before
                                ' ShowDialog blocks.
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()  '再描画
                            FrmPrint.ShowDialog()
                            FrmPrint.Dispose()
                            FrmPrint = Nothing
                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                    '=================================================================
                    'ＰＤＦ作成
                    '=================================================================
                Case Ｆ.ＰＤＦ
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The report form is shown for PDF only when subPDFFile_Out returns 0;
                            ' any other result skips it and leaves the current message in place.
                            intPDFFileCheck = subPDFFile_Out()
                            If intPDFFileCheck = 0 Then
                                gintPrintType = 3
                                FrmPrint.ShowDialog()
                                FrmPrint.Dispose()
                                FrmPrint = Nothing
                            End If
                        Else
                            ' On this path a failed data fetch clears the message; the preview,
                            ' print and CSV paths leave it unchanged.
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case Ｆ.ＣＳＶ
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            ' Unlike the other output paths, the CSV path sets no gintPrintType
                            ' and shows no report form; the message is cleared once writing ends.
                            Call subＣＳＶ書出処理()
                            .CntFP.mcntFPstrMsg = ""     ' メッセージ
                            .CntFP.cntsubFP_Disp(5)      ' メッセージ表示
                        End If
                    End If

            End Select

        End With
        e = 0

    End Sub

    ''' <summary>
    ''' Returns False and shows message 17 when mblnERR_On is set, which stops every output path
    ''' before any data is fetched.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        Dim FncRtn As Boolean = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                FncRtn = False
            End If
        End With

        Return FncRtn

    End Function

    ''' <summary>
    ''' Runs gFrm集計明細 as a modal dialog to fetch customer counts. Its parameters are reset and set
    ''' first, and its output table is read after ShowDialog returns. int期間 (1 current, 2 prior) is
    ''' passed through and chooses D_KYAKU or ZD_KYAKU.
    ''' </summary>
    Private Sub sub客数取得_Main(ByVal int期間 As Integer)
        Dim intLOOP As Integer
        Dim intCOUNT As Integer

        With gFrm集計明細
            .sub取得_new()   'データ取得パラメータ初期化
            .sub明細_new()   '明細パラメータ初期化

            'gPara取得().blnGetFlagの設定
            .gPara取得(39).blnGetFlag = True     '客数取得

            '明細aryPara明細().blnGetFlagの設定
            .gPara明細(6).blnGetFlag = True     '客数

            .sub基本Group_new()           'バインドチェック用パラメータ初期化
            .subGroup_new()               'グループパラメータ初期化

            .gPara基本(3).intGroup = 0    '店舗
            .gPara基本(13).intGroup = 1   '客数

            ' Cleared before ShowDialog so that the row count read afterwards covers only this
            ' fetch.
            .gudtOutTable_1.Clear()

            .ShowDialog()

            intCOUNT = .gudtOutTable_1.Rows.Count '取得されたデータ数

            'データセットテーブルに書き込む処理
            For intLOOP = 0 To intCOUNT - 1
                '客層別・店別客層計を一括処理で書き込まれます
                Call subdtbDataTable_To_dtbKyaku(int期間, 1, .gudtOutTable_1.Rows(intLOOP))
                ' Each row is posted twice: once under its own segment, and once under segment
                ' 9999, so that the store's total across all segments builds up.
                Call subdtbDataTable_To_dtbKyaku(int期間, 2, .gudtOutTable_1.Rows(intLOOP))
            Next
        End With

    End Sub

    '----------------------------------------------------------------------------
    ' 機能      : データテーブルの内容をデータセットテーブルに書き込む処理
    ' 
    ' 返り値    : なし
    ' 
    ' 機能説明  : 
    ' 
    ' 備考      : 
    '----------------------------------------------------------------------------
    Private Sub subdtbDataTable_To_dtbKyaku(ByVal int期間 As Integer, ByVal intType As Integer, ByVal dROW As DataRow)

        Dim aryKey(1) As Object

        ' Type 1 keeps the row's segment; type 2 replaces it with 9999, the key of the all-segment
        ' row.
        Select Case intType

            Case 1  '客層別
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intKykso = dROW("GKYKSO")
                gItemData.decKyaku = dROW("KYAKU_KSUU")
            Case 2  '客層計
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intKykso = 9999
                gItemData.decKyaku = dROW("KYAKU_KSUU")
        End Select

        Dim rowfind As DataRow   'データロウオブジェクト
        ' Per-store and all-store totalling are separate flags. Example: with both set, a row with
        ' GTENPO 5, GKYKSO 2, KYAKU_KSUU 30 and period 1 adds 30 to D_KYAKU of (5,2) and (99999,2)
        ' for type 1, then of (5,9999) and (99999,9999) for type 2.
        If gblnItemTenpo = True Then
            '店ごとの場合(通常処理)
            aryKey(0) = gItemData.intTenpo
            aryKey(1) = gItemData.intKykso
            rowfind = gdtbkyaku.Rows.Find(aryKey)

            If rowfind Is Nothing Then
                '検索ﾃﾞｰﾀなし
                subKyaku_Insert(int期間)
            Else
                '検索ﾃﾞｰﾀあり
                subKyaku_Update(int期間, rowfind)
            End If
        End If
        If gblnAllTenpo = True Then

            ' This overwrites gItemData.intTenpo, so the per-store block must run before this one.
            gItemData.intTenpo = 99999

            aryKey(0) = gItemData.intTenpo
            aryKey(1) = gItemData.intKykso
            rowfind = gdtbkyaku.Rows.Find(aryKey)

            If rowfind Is Nothing Then
                '検索ﾃﾞｰﾀなし
                subKyaku_Insert(int期間)
            Else
                '検索ﾃﾞｰﾀあり
                subKyaku_Update(int期間, rowfind)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the key row from gItemData and adds the count to its 0 defaults before Rows.Add,
    ''' which raises an exception if the key already exists.
    ''' </summary>
    Private Sub subKyaku_Insert(ByVal int期間 As Integer)

        Dim rowNew As DataRow   'データロウオブジェクト
        rowNew = gdtbkyaku.NewRow()
        rowNew.Item("TENPO") = gItemData.intTenpo
        rowNew.Item("KYKSO") = gItemData.intKykso
        '更新処理
        subKyaku_Update(int期間, rowNew)
        gdtbkyaku.Rows.Add(rowNew)

    End Sub

    Private Sub subKyaku_Update(ByVal int期間 As Integer, ByVal rowFind As DataRow)

        ' Any int期間 other than 1 or 2 leaves the row unchanged, so subKyaku_Insert would then add
        ' a row holding only zeros.
        Select Case int期間
            Case 1
                '今期ﾃﾞｰﾀ
                rowFind.Item("D_KYAKU") = CDec(rowFind.Item("D_KYAKU")) + gItemData.decKyaku
            Case 2
                '前期ﾃﾞｰﾀ
                rowFind.Item("ZD_KYAKU") = CDec(rowFind.Item("ZD_KYAKU")) + gItemData.decKyaku

        End Select

    End Sub

#End Region


End Class '################################################# Class End
