' Builds the data behind a store report and writes the output to a PDF file. Four selection-copy
' routines move the checked department, supplier, maker and season codes into the aggregation form
' gFrm集計明細 and switch on the matching filter flags. Fncデータ取得実行 loads the store master for the
' chosen store and report ranges, then runs the aggregation form twice, once for the entered
' period and once for the same period a year earlier. It merges each result and its customer
' counts into the shared tables gdtbMain and gdtbkyaku, then sorts both by store and KYKSO.
' subPDFFile_Out runs the shared file-save routine and shows a message that matches its result
' code.
Imports System.Data.OracleClient
Imports ActiveReports
Imports ActiveReports.Export.Pdf

Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

#Region "部門範囲設定"
    ''' <summary>
    '''    部門範囲設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sub部門_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intCnt As Integer

        ' Only the first intCnt entries of the selection form's list are scanned, so any entries
        ' past this count are ignored.
        intCnt = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            j = -1
            ' Filter 6 is switched on even when nothing is selected, in which case it is given an
            ' empty code list.
            .gPara基本(6).blnWhereFlag = True

            ' Emptying the array and count first means codes from an earlier call never carry over
            ' into this one.
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            ' Only the first intCnt entries of the selection list are scanned. Selected codes are
            ' copied in list order. For example, if entries 0 and 2 of three are selected, the
            ' array becomes their two codes and the count is 2.
            For i = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then
                    j = j + 1
                    .mintBUMON_Free_MAX = j + 1
                    ' ReDim Preserve grows the array by exactly one slot for each selected entry
                    ' and keeps the codes already copied.
                    ReDim Preserve .mudtBUMON_SET(j)
                    .mudtBUMON_SET(j) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).intCd
                End If
            Next i
        End With

    End Sub
#End Region

#Region "仕入先範囲設定"
    ''' <summary>
    '''    仕入先範囲設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sub仕入先_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intCnt As Integer

        intCnt = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細
            j = -1
            ' Supplier selections drive filter 7, and the copy keeps the same list order and count
            ' rules as the department routine above.
            .gPara基本(7).blnWhereFlag = True

            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For i = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(i).blnSEL = True Then
                    j = j + 1
                    .mintSIIRE_Free_MAX = j + 1
                    ReDim Preserve .mudtSIIRE_SET(j)
                    .mudtSIIRE_SET(j) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(i).intCd
                End If
            Next i
        End With

    End Sub
#End Region

#Region "メーカー範囲設定"
    ''' <summary>
    '''    メーカー範囲設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subメーカー_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intCnt As Integer

        intCnt = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            j = -1
            ' Maker selections drive filter 8, copied in list order with the count kept one above
            ' the last index written.
            .gPara基本(8).blnWhereFlag = True

            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            For i = 0 To intCnt - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(i).blnSEL = True Then
                    j = j + 1
                    .mintMAKER_Free_MAX = j + 1
                    ReDim Preserve .mudtMAKER_SET(j)
                    .mudtMAKER_SET(j) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(i).intCd
                End If
            Next i
        End With

    End Sub
#End Region

#Region "季節範囲設定"
    ''' <summary>
    '''    季節範囲設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sub季節_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intCnt As Integer

        intCnt = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細
            j = -1
            ' Season selections drive filter 29, and an empty selection leaves an empty array with
            ' a count of 0.
            .gPara基本(29).blnWhereFlag = True

            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For i = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).blnSEL = True Then
                    j = j + 1
                    .mintKISETU_Free_MAX = j + 1
                    ReDim Preserve .mudtKISETU_SET(j)
                    .mudtKISETU_SET(j) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).intCd
                End If
            Next i
        End With

    End Sub
#End Region

#Region "ＰＤＦ書出し"
    ''' <summary>
    '''　　ＰＤＦ書出し
    ''' </summary>
    ''' <returns>書出し結果</returns>
    ''' <remarks></remarks>
    Private Function subPDFFile_Out() As Integer
        Dim intRtn As Integer      '関数戻り値

        ' Both full-width and half-width spaces are removed from the header title, so "売上 日報"
        ' gives the dialog title "売上日報ＰＤＦ書出し".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        ' The default file name is the space-free title, an underscore and the program ID, with
        ' ".PDF" appended.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        ' The save itself runs inside pfcCSV_Write_Main, and its outcome is read back only through
        ' mintCSV_Write_Status.
        gobjCommDB.pfcCSV_Write_Main()
        intRtn = gobjCommDB.mintCSV_Write_Status

        ' Status 0, 1 and 2 select messages 29, 22 and 23, and any other status selects message
        ' 20.
        Select Case intRtn
            Case 0      'データ有り 
                '正常終了 
                If gobjCommDB.FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                Else
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1      'データ無し 
                '該当データ無し 
                If gobjCommDB.FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                Else
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2      'キャンセル 
                If gobjCommDB.FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                Else
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else   '異常終了 
                If gobjCommDB.FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                Else
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

        ' The raw status is returned so that the caller can tell success, no data, cancel and
        ' error apart.
        subPDFFile_Out = intRtn

    End Function
#End Region

#Region " データ取得実行関数 "
    ''' <summary>
    ''' Returns True once the data is loaded and sorted, and returns False only when gdtbMain ends
    ''' up with no rows.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean
        Fncデータ取得実行 = True


        '------ 開始処理 ------

        Dim dtm今年度 As Date
        Dim dtm前年度 As Date

        Dim lng開始 As Long
        Dim lng終了 As Long

        Dim strSort As String

        ' The same sort key orders both the sales table and the customer-count table.
        strSort = "TENPO , KYKSO "

        lng終了 = 0
        lng開始 = 0

        With gFrmプリント範囲

            ' The progress bar is sized to 8 steps, and each stage below advances it by one until
            ' it reaches 8.
            .CntFP.mcntFPintPbar(0) = 8
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            If gobjCommDB.FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            Else
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ''<リフレッシュ>
            .CntFP.Refresh()

            ' These two check states are passed to the store-master fetch as its item-wide and
            ' store-wide output switches.
            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked         '商品の時に全データ出力を行う、行わない
            gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked          '店舗の時に全データ出力を行う、行わない

            'テーブル消去
            gdtbMain.Clear()
            gdtbkyaku.Clear()
            gdtbTenpoTotal.Clear()
            'メインテーブル件数カウント変数の初期化
            mdecRec_Cnt = 0
            ' With title flag 1, the report range is fixed at 0 to 9999.
            If gudt項目Data(enmKoumoku.Title).mintFlag = 1 Then

                '開始から終了の店舗のＳＮＡＭＥマスターを取得する
                gobjSname.mintKaisya = gintIni会社

                ' A processing-store setting of 99999 uses the store From–To range, and any other
                ' value limits both ends of the range to the From store.
                If gintIni処理店舗 = 99999 Then    '店舗From-To

                    gobjSname.FncSNAME_DataTable_Get_KYKSO(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), 0, 9999)

                Else                    '通常ならば店舗Fromのみ

                    gobjSname.FncSNAME_DataTable_Get_KYKSO(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), 0, 9999)

                End If

            End If
            ' With title flag 2, the report range comes from the report boxes, and CInt throws if
            ' a box is empty or non-numeric; if the flag is neither 1 nor 2, no master rows are
            ' loaded.
            If gudt項目Data(enmKoumoku.Title).mintFlag = 2 Then

                '開始から終了の店舗のＳＮＡＭＥマスターを取得する
                gobjSname.mintKaisya = gintIni会社

                If gintIni処理店舗 = 99999 Then      '店舗From-To

                    gobjSname.FncSNAME_DataTable_Get_KYKSO(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), CInt(.txtレポートFrom.Text), CInt(.txtレポートTo.Text))

                Else                    '通常ならば店舗Fromのみ

                    gobjSname.FncSNAME_DataTable_Get_KYKSO(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), CInt(.txtレポートFrom.Text), CInt(.txtレポートTo.Text))

                End If


            End If

            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            '-------------------------------今年度のデータを取得する処理---------------------------------------
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' Start and end dates are both taken from the From box, and the date manager derives
            ' the week, month, quarter and year bounds from that single day.
            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付From.Text, "/", ""))

            gobj日付管理.Fnc日付範囲取得()      '開始終了日付取得
            gobj日付管理.Fnc年月範囲取得()      '開始終了年月取得

            ' Values 1 to 6 select day, week, month, quarter, year or the typed From–To range, and
            ' any other value leaves both bounds at 0.
            Select Case gintRbnFlag2

                Case 1

                    ' Removing the slashes turns "2024/04/01" into 20240401.
                    lng開始 = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    lng終了 = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

                Case 2

                    lng開始 = gobj日付管理.mintStart週日付
                    lng終了 = gobj日付管理.mintEnd週日付

                Case 3

                    lng開始 = gobj日付管理.mintStart月日付
                    lng終了 = gobj日付管理.mintEnd月日付

                Case 4
                    lng開始 = gobj日付管理.mintStart４半日付
                    lng終了 = gobj日付管理.mintEnd４半日付
                Case 5
                    lng開始 = gobj日付管理.mintStart年日付
                    lng終了 = gobj日付管理.mintEnd年日付
                Case 6
                    lng開始 = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    lng終了 = CLng(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

            End Select

            '集計明細共通項目設定
            sub集計明細_共通項目作成()

            '年月パラメータ設定（抽出用）
            With gFrm集計明細
                .gPara基本(1).lngFrom = lng開始
                .gPara基本(1).lngTo = lng終了

                ' ShowDialog blocks until the aggregation form closes, so its output table is
                ' complete when its row count is read.
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With

            '店舗別売上抽出--今年度
            Call subdtbData_To_dtbMain_Syori(1)

            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

            sub客数取得_Main(1)

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            '-------------------------------前年度のデータを取得する処理---------------------------------------

            dtm前年度 = CDate(.txt日付From.Text).AddYears(-1)         ' 前年度---前年度処理
            ' Both dates are the From date less one year, so the date manager again starts from a
            ' single day.
            dtm今年度 = CDate(.txt日付From.Text).AddYears(-1)         ' 前年度比較用---今年度処理


            ' CStr on a Date follows the current culture's short date format, so 2023/04/01
            ' becomes 20230401 only when that format is yyyy/MM/dd.
            gobj日付管理.mintStartDate = CInt(Replace(CStr(dtm前年度), "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(CStr(dtm今年度), "/", ""))

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            Select Case gintRbnFlag2

                Case 1

                    ' Single-day mode reads back the shifted start and end dates that were set
                    ' above.
                    lng開始 = gobj日付管理.mintStartDate
                    lng終了 = gobj日付管理.mintEndDate

                Case 2

                    lng開始 = gobj日付管理.mintStart週日付
                    lng終了 = gobj日付管理.mintEnd週日付

                Case 3

                    lng開始 = gobj日付管理.mintStart月日付
                    lng終了 = gobj日付管理.mintEnd月日付

                Case 4

                    lng開始 = gobj日付管理.mintStart４半日付
                    lng終了 = gobj日付管理.mintEnd４半日付

                Case 5

                    lng開始 = gobj日付管理.mintStart年日付
                    lng終了 = gobj日付管理.mintEnd年日付

                Case 6

                    ' Range mode shifts both the From date and the To date back one year, for
                    ' example 2024/04/01–2024/04/30 becomes 20230401–20230430.
                    dtm前年度 = CDate(.txt日付From.Text).AddYears(-1)         ' 前年度---前年度処理
                    dtm今年度 = CDate(.txt日付To.Text).AddYears(-1)         ' 前年度比較用---今年度処理

                    lng開始 = CInt(Replace(CStr(dtm前年度), "/", ""))
                    lng終了 = CInt(Replace(CStr(dtm今年度), "/", ""))


            End Select

            '集計明細共通項目設定
            sub集計明細_共通項目作成()

            '年月パラメータ設定（抽出用）
            With gFrm集計明細
                .gPara基本(1).lngFrom = lng開始
                .gPara基本(1).lngTo = lng終了

                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With

            '店舗別売上抽出--前年度
            Call subdtbData_To_dtbMain_Syori(2)

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            sub客数取得_Main(2)

            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)

            '--------------------------Sort-----------------------------------------
            Dim tw_dtw売上 As DataView

            Dim wdt As DataTable

            ' Rows are copied in the view's sorted order into an empty copy of the table, because
            ' a DataView sort alone does not reorder the table's own rows.
            tw_dtw売上 = gdtbMain.DefaultView
            ' Clone copies only the columns and constraints, so wdt starts with no rows.
            wdt = gdtbMain.Clone()

            tw_dtw売上.Sort = strSort

            For Each rowView As DataRowView In tw_dtw売上

                wdt.ImportRow(rowView.Row)

            Next

            gdtbMain.Clear()

            ' From here on, the global reference points to the new sorted table.
            gdtbMain = wdt

            .CntFP.mcntFPintPbar(1) = 7
            .CntFP.cntsubFP_Disp(6)


            Dim tw_dtw客数 As DataView
            Dim wdtkyaku As DataTable

            tw_dtw客数 = gdtbkyaku.DefaultView
            wdtkyaku = gdtbkyaku.Clone()

            tw_dtw客数.Sort = strSort

            For Each rowView As DataRowView In tw_dtw客数

                wdtkyaku.ImportRow(rowView.Row)

            Next

            gdtbkyaku.Clear()

            gdtbkyaku = wdtkyaku

            '---------------------Sort---------------------------------

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            .CntFP.mcntFPintPbar(1) = 8
            .CntFP.cntsubFP_Disp(6)

            ''<リフレッシュ>
            .CntFP.Refresh()

            ' The final count comes from the merged table alone and replaces the totals summed
            ' after each extraction.
            mdecRec_Cnt = gdtbMain.Rows.Count

            If mdecRec_Cnt = 0 Then
                'データ無しメッセージ編集 
                If gobjCommDB.FncGET_MSG(15, 15) = True Then
                    MsgBox(gobjCommDB.mstrMsg_1)
                Else
                End If
                ' Focus goes back to the store From box when it is enabled, and otherwise to the
                ' date From box.
                If .txt店舗From.Enabled Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

                Fncデータ取得実行 = False
            End If
        End With
    End Function
#End Region

#Region "売上XMLデータクラス定義"
    ''' <summary>
    ''' A value type holding only string fields, one for each report condition and header item, each
    ''' Nothing until it is assigned.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure
#End Region

End Class
