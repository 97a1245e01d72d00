' Turns the choices on the print-range form and the per-item flags in gudt項目Data into filter,
' grouping and fetch settings on the shared gFrm集計明細 object. sub集計明細_共通項目作成 walks the items in a
' fixed order. For each enabled item, it leaves the filter off when the entered range covers every
' code; otherwise it switches the filter on and copies the From/To values into that item's gPara基本
' slot. A flag of 10 or 11 on some items hands off to a multi-selection routine instead.
' sub店舗_範囲_To_集計 shows this for stores, copying the codes picked on the store selection form into
' a list on gFrm集計明細. Nothing is returned; every result is written into gFrm集計明細's fields.
Imports CLS共通処理.cls共通処理
Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

#Region "--集計用メソッド-------------------------------------------------------------------↓↓↓"

    ''' <summary>
    ''' Every item follows one pattern. An item with flag 0 is skipped; some items are enabled by
    ''' any non-zero flag, others only by a flag of exactly 1. A From of 0 with a To at or above the
    ''' item's maximum code means no restriction and leaves blnWhereFlag unset; anything else turns
    ''' the filter on. When mintToTxtFlag is 1 the range runs From..To; otherwise From is used for
    ''' both ends, giving an exact match. Each CLng throws if its text box is blank or non-numeric,
    ''' so the range boxes must hold numbers before this runs.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()
        '-----------------------
        '共通項目を作成
        '-----------------------

        With gFrm集計明細
            ' Runs before any parameter is set, so every assignment below is made after it and is
            ' the value left in place.
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True '帳票印刷
            .gintTanaDate = 0

            'タイトル
            .gPara基本(1).blnWhereFlag = True
            'データをグルーピング
            .gPara基本(3).intGroup = 0
            ' Slot 3 is the store slot and slot 13 the report slot filled further down. These
            ' grouping values are set for them whether or not their filters end up switched on.
            .gPara基本(13).intGroup = 1

            ' These fetch flags, and the detail flags below, are fixed and do not depend on any
            ' user choice.
            .gPara取得(51).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True

            ' An Oracle-style optimizer hint naming index urtzm_idx_1 for alias urtzm, stored as
            ' plain text in hint slot 4.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            'データを取得
            If gudt項目Data(enmKoumoku.tenpo).mintFlag <> 0 Then
                ' When the configured processing store is 99999, the user's choices decide the
                ' store filter. Any other value pins the filter to that one store and ignores both
                ' the range boxes and the multi-selection.
                If gintIni処理店舗 = 99999 Then 'FULL画面ないから
                    ' Flags 10 and 11 mean several stores were picked one by one, so the list is
                    ' built by sub店舗_範囲_To_集計 instead of a From/To range.
                    If gudt項目Data(enmKoumoku.tenpo).mintFlag = 10 Or gudt項目Data(enmKoumoku.tenpo).mintFlag = 11 Then
                        '店舗から範囲選択が複数の場合
                        Call sub店舗_範囲_To_集計()
                    ElseIf CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        ' From 0 with To 99999 or more covers every store, so the store filter is
                        ' explicitly switched off. Example: From 0, To 99999 gives no filter,
                        ' while From 0, To 500 falls through to the Else branch.
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        ' Unlike the other items, the store range always uses both From and To;
                        ' mintToTxtFlag is not consulted.
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text
                        .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    ' Example: a configured store of 123 gives lngFrom = lngTo = 123, an exact
                    ' match on that store.
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If
            '大分類
            If gudt項目Data(enmKoumoku.Bcls).mintFlag = 1 Then
                ' Example: From 0 and To 9999 leaves slot 4 unfiltered. From 0 and To 50 with
                ' mintToTxtFlag 1 filters 0..50.
                If Not (CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999) Then
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Bcls).mintToTxtFlag = 1 Then

                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類To.Text
                    Else
                        ' Without a To box, the single From value is used as both bounds. Example:
                        ' From 12 gives 12..12.
                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類From.Text
                    End If
                End If
            End If

            '分類
            If gudt項目Data(enmKoumoku.Scls).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999) Then
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Scls).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類To.Text
                    Else
                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類From.Text
                    End If
                End If

            End If

            '部門
            If gudt項目Data(enmKoumoku.Bumo).mintFlag <> 0 Then
                ' Flag 10 or 11 hands off to the department multi-selection routine and skips the
                ' range boxes entirely.
                If gudt項目Data(enmKoumoku.Bumo).mintFlag = 10 Or gudt項目Data(enmKoumoku.Bumo).mintFlag = 11 Then
                    '部門から範囲選択が複数の場合
                    Call sub部門_範囲_To_集計()
                Else
                    If Not (CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999) Then
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(enmKoumoku.Bumo).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text
                        Else
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門From.Text
                        End If
                    End If

                End If
            End If

            '仕入先
            If gudt項目Data(enmKoumoku.Sire).mintFlag <> 0 Then
                If gudt項目Data(enmKoumoku.Sire).mintFlag = 10 Or gudt項目Data(enmKoumoku.Sire).mintFlag = 11 Then
                    '仕入先から範囲選択が複数の場合
                    Call sub仕入先_範囲_To_集計()
                Else
                    ' The "everything" threshold differs per item. It is 999999 here, 9999 for
                    ' departments, 999999999 for makers, 9999999999999 for products, staff and
                    ' customers, and 999 for colour, size and season.
                    If Not (CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999) Then
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(enmKoumoku.Sire).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先To.Text
                        Else
                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先From.Text
                        End If
                    End If
                End If
            End If

            'メーカー
            If gudt項目Data(enmKoumoku.Meka).mintFlag <> 0 Then
                If gudt項目Data(enmKoumoku.Meka).mintFlag = 10 Or gudt項目Data(enmKoumoku.Meka).mintFlag = 11 Then
                    'メーカーから範囲選択が複数の場合
                    Call subメーカー_範囲_To_集計()
                Else
                    If Not (CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999) Then
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(enmKoumoku.Meka).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text
                        Else
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーFrom.Text
                        End If
                    End If
                End If
            End If

            'クラス
            If gudt項目Data(enmKoumoku.Clss).mintFlag = 1 Then
                ' This item is enmKoumoku.Clss (12) but writes gPara基本(9); the two index sets
                ' do not line up, so keep each pair as written.
                If Not (CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999) Then
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Clss).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text
                    Else
                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスFrom.Text
                    End If
                End If
            End If

            '商品
            If gudt項目Data(enmKoumoku.Shin).mintFlag <> 0 Then
                ' This threshold is larger than an Integer can hold, so the comparison relies on
                ' the Long values returned by CLng.
                If Not (CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999) Then
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Shin).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text
                    Else
                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品From.Text
                    End If
                End If
            End If

            '担当者
            If gudt項目Data(enmKoumoku.Tant).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999) Then
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Tant).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者To.Text
                    Else
                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者From.Text
                    End If
                End If
            End If
            '得意先
            If gudt項目Data(enmKoumoku.Tokui).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999) Then
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Tokui).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text
                    Else
                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先From.Text
                    End If
                End If
            End If
            '委託
            If gudt項目Data(enmKoumoku.Take).mintFlag = 1 Then
                ' Here the To value must equal 999999999 exactly, where the other items use >=. A
                ' To above that value turns the filter on.
                If Not (CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999) Then
                    .gPara基本(19).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Take).mintToTxtFlag = 1 Then
                        .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text
                        .gPara基本(19).lngTo = gFrmプリント範囲.txt委託To.Text
                    Else
                        .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text
                        .gPara基本(19).lngTo = gFrmプリント範囲.txt委託From.Text
                    End If
                End If
            End If
            'レポート
            If gudt項目Data(enmKoumoku.rep).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999) Then
                    ' This is slot 13, the same slot given a grouping value at the top of the
                    ' method.
                    .gPara基本(13).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.rep).mintToTxtFlag = 1 Then
                        .gPara基本(13).lngFrom = gFrmプリント範囲.txtレポートFrom.Text
                        .gPara基本(13).lngTo = gFrmプリント範囲.txtレポートTo.Text
                    Else
                        .gPara基本(13).lngFrom = gFrmプリント範囲.txtレポートFrom.Text
                        .gPara基本(13).lngTo = gFrmプリント範囲.txtレポートFrom.Text
                    End If
                End If
            End If
            'レジ
            If gudt項目Data(enmKoumoku.reg).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999) Then
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.reg).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text
                    Else
                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジFrom.Text
                    End If
                End If

            End If
            '品番
            If gudt項目Data(enmKoumoku.Hinn).mintFlag = 1 Then
                ' Item codes are text, so this test is a string comparison rather than CLng. A
                ' blank From together with a To that sorts at or after the all-z string counts as
                ' unrestricted.
                If Not (gFrmプリント範囲.txt品番From.Text.Trim = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz") Then

                    ' Slot 26 only carries the on flag; the bounds are kept as strings in
                    ' gstrHINBANFrom and gstrHINBANTo instead of lngFrom and lngTo.
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Hinn).mintToTxtFlag = 1 Then
                        ' The text is copied as entered, without Trim, even though the blank test
                        ' above trims From.
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text

                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If
            'カラー
            If gudt項目Data(enmKoumoku.Coler).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999) Then
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Coler).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text
                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーTo.Text
                    Else
                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text
                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーFrom.Text
                    End If
                End If
            End If
            'サイズ
            If gudt項目Data(enmKoumoku.Sizei).mintFlag = 1 Then
                If Not (CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999) Then
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(enmKoumoku.Sizei).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text
                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズTo.Text
                    Else
                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text
                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズFrom.Text
                    End If
                End If
            End If
            '季節
            If gudt項目Data(enmKoumoku.Seasn).mintFlag <> 0 Then
                ' Flag 10 or 11 hands off to the season multi-selection routine, as for
                ' departments, suppliers and makers.
                If gudt項目Data(enmKoumoku.Seasn).mintFlag = 10 Or gudt項目Data(enmKoumoku.Seasn).mintFlag = 11 Then
                    '季節から範囲選択が複数の場合
                    Call sub季節_範囲_To_集計()
                Else
                    If Not (CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999) Then
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(enmKoumoku.Seasn).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節To.Text
                        Else
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節From.Text
                        End If
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Collects the stores ticked on the store selection form into gFrm集計明細.mudtTENPO_SET and marks
    ''' the store filter as a free selection. Example: with mintTenpo_Max 6 and entries 0, 2 and 5
    ''' ticked, mudtTENPO_SET ends up holding those three codes in that order, and
    ''' mintTENPO_Free_MAX ends at 3.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim introop As Integer

        Dim intTenpoFreeCount As Integer
        ' Only the first mintTenpo_Max entries of the selection array are scanned.
        Dim intCnt As Integer = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        ' Starts at -1 so the first ticked store lands at index 0; it always holds the last filled
        ' index, one less than the count.
        intTenpoFreeCount = -1
        With gFrm集計明細
            ' The filter is turned on even if no store turns out to be ticked; the list then stays
            ' empty and the count stays 0.
            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 leaves an empty array, so codes from an earlier call are not kept.
            ReDim .mudtTENPO_SET(-1)

            .mintTENPO_Free_MAX = 0 'フリー時店舗数
            .mblnTenpoFree = True  'フリー時Flag

            For introop = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(introop).blnTSEL = True Then
                    intTenpoFreeCount = intTenpoFreeCount + 1
                    ' Kept equal to the number of codes stored so far.
                    .mintTENPO_Free_MAX = intTenpoFreeCount + 1
                    ' Grows the array by one slot while keeping the codes already stored.
                    ReDim Preserve .mudtTENPO_SET(intTenpoFreeCount)
                    .mudtTENPO_SET(intTenpoFreeCount) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(introop).intCd

                End If
            Next
        End With

    End Sub


#End Region

End Class
