' Builds the year and period columns of one CSV line, and adds detail rows into the summary
' tables. The two CSV setters each append seventeen comma-terminated fields for the shared current
' row mRow onto the shared string mstrData. They look up customer counts in gdtbkyaku by store and
' customer segment, and store totals in gdtbTenpoTotal by store. Each ratio falls back to a
' formatted zero when its lookup row is missing or either operand is zero. Separately,
' subdtbData_To_dtbMain_Syori walks gudtOutTable_1 and passes each row to subRowData_Syori, which
' loads the shared gItemData and inserts or updates rows of gdtbMain and gdtbTenpoTotal.
Imports System.Data.OracleClient
Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the current-year fields (Y_ columns, previous year in ZY_) for mRow in a fixed
    ''' order. sub期間CSVﾃﾞｰﾀ設定 writes the same seventeen positions from the KK_ and ZKK_ columns, so
    ''' a field added or moved here needs the same change there to keep the two layouts alike. The
    ''' caller must set mRow and mstrData first; mstrData is only appended to, never reset, here.
    ''' </summary>
    Public Sub sub年次CSVﾃﾞｰﾀ設定()

        ' Customer count for this store and segment, set by the lookup further down and reused by
        ' the 9999-row share and the sales-per-customer field; it stays 0 when gdtbkyaku has no
        ' matching row.
        Dim decKyaku As Decimal
        ' Two-part key (store, segment) for gdtbkyaku; Rows.Find needs the table's primary key to
        ' have matching columns in the same order, and throws if the table has no primary key.
        Dim Key() As Object = New Object(1) {}
        ' One-part key (store) for gdtbTenpoTotal.
        Dim Key_N() As Object = New Object(0) {}
        Dim ＴＲ As DataRow

        mstrData = mstrData & mRow.Item("Y_KOSU").ToString & ","


        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")

        ＴＲ = gdtbkyaku.Rows.Find(Key)

        ' A missing row and a zero on either side both write 0.0, so the division below never gets
        ' a zero divisor.
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            ' Or evaluates both sides, so both values go through CDec even when the first is zero;
            ' a DBNull in either column makes CDec throw.
            If CDec(mRow.Item("Y_KOSU")) = 0 Or _
               CDec(ＴＲ.Item("Y_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "#######0.0") & ","
            Else

                ' Multiplying by 10, truncating with Fix and dividing by 10 cuts the result after
                ' one decimal instead of rounding: 25 / 8 = 3.125, times 10 is 31.25, Fix gives
                ' 31, and 3.1 is written; 3.19 would also become 3.1.
                Dim 変換後 As Decimal = 0
                Dim 変換後小数第一位切捨 As Decimal = 0
                '1人当り客数(年/月)=(売上客数)÷(客数)
                '小数第二位以下は切捨
                変換後 = CDec(mRow.Item("Y_KOSU")) / CDec(ＴＲ.Item("Y_KYAKU")) * 10
                変換後小数第一位切捨 = Fix(変換後)
                変換後 = 変換後小数第一位切捨 / 10
                mstrData = mstrData & Format(変換後, "#######0.0") & ","

            End If
        End If

        '売上客数の店舗合計に対する比率
        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow.Item("Y_KOSU")) = 0 Or _
               CDec(ＴＲ.Item("Y_KOSU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Share of the store total as a percentage, rounded by Format to two places: 1 / 3
                ' * 100 = 33.333... is written as 33.33.
                mstrData = mstrData & Format(CDec(mRow.Item("Y_KOSU")) / CDec(ＴＲ.Item("Y_KOSU")) * 100, "###0.00") & ","
            End If
        End If

        '売上客数の対前年比
        If CDec(mRow.Item("Y_KOSU")) = 0 Or _
           CDec(mRow.Item("ZY_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Year-over-year as a percentage of last year's value: 150 this year over 120 last
            ' year writes 125.00.
            mstrData = mstrData & Format(CDec(mRow.Item("Y_KOSU")) / CDec(mRow.Item("ZY_KOSU")) * 100, "###0.00") & ","
        End If

        '店舗×客層の客数
        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")
        ＴＲ = gdtbkyaku.Rows.Find(Key)
        ' The same key as the first lookup is rebuilt, because Key is reused across sections.
        If ＴＲ Is Nothing Then
            mstrData = mstrData & "0" & ","
            decKyaku = 0
        Else
            ' The count is written by plain decimal-to-string conversion, not a format pattern, so
            ' it has no fixed number of decimals.
            mstrData = mstrData & CDec(ＴＲ.Item("Y_KYAKU")) & ","
            ' This assignment must run before the two later sections that read decKyaku.
            decKyaku = ＴＲ.Item("Y_KYAKU")

        End If

        '店舗×客層=９９９９にセットした値(対象:客数)
        '客数の比率　＝当年(月)÷客数
        Key(0) = mRow.Item("TENPO")
        ' The divisor is the row stored under segment 9999 for this store; 30 customers over 120
        ' in that row writes 25.00.
        Key(1) = 9999
        ＴＲ = gdtbkyaku.Rows.Find(Key)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Tests decKyaku rather than looking up the segment row again, so a missing segment
            ' row also gives 0.00 here.
            If decKyaku = 0 Or _
               CDec(ＴＲ.Item("Y_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(decKyaku / CDec(ＴＲ.Item("Y_KYAKU")) * 100, "###0.00") & ","


            End If
        End If

        '客数の対前年比

        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")

        ＴＲ = gdtbkyaku.Rows.Find(Key)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(ＴＲ.Item("Y_KYAKU")) = 0 Or _
               CDec(ＴＲ.Item("ZY_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(ＴＲ.Item("Y_KYAKU")) / CDec(ＴＲ.Item("ZY_KYAKU")) * 100, "###0.00") & ","


            End If
        End If

        '当年(月)の売上額の取得
        mstrData = mstrData & mRow.Item("Y_URKEI").ToString & ","

        '客数あたりの売上額
        '売上額÷客数
        If CDec(mRow.Item("Y_URKEI")) = 0 Or _
           decKyaku = 0 Then

            mstrData = mstrData & "0" & ","
        Else
            ' Fix truncates toward zero: 10000 / 30 = 333.33 is written as 333, and -75 / 10 gives
            ' -7.
            mstrData = mstrData & Fix(CDec(mRow.Item("Y_URKEI")) / decKyaku) & ","


        End If


        '売上額÷売上数量
        If CDec(mRow.Item("Y_URKEI")) = 0 Or _
          CDec(mRow.Item("Y_KOSU")) = 0 Then
            mstrData = mstrData & "0" & ","

        Else
            ' Divides by the item count. For example, 9000 / 37 gives 243.
            mstrData = mstrData & Fix(CDec(mRow.Item("Y_URKEI")) / CDec(mRow.Item("Y_KOSU"))) & ","


        End If

        '売上額の店舗合計に対する比率
        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","

        Else

            If CDec(mRow.Item("Y_URKEI")) = 0 Or _
               CDec(ＴＲ.Item("Y_URKEI")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(mRow.Item("Y_URKEI")) / CDec(ＴＲ.Item("Y_URKEI")) * 100, "###0.00") & ","


            End If


        End If

        '値引額
        mstrData = mstrData & mRow.Item("Y_NEBIKI").ToString & ","

        '売上額の対前年比
        If CDec(mRow.Item("Y_URKEI")) = 0 Or _
           CDec(mRow.Item("ZY_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","

        Else
            mstrData = mstrData & Format(CDec(mRow.Item("Y_URKEI")) / CDec(mRow.Item("ZY_URKEI")) * 100, "###0.00") & ","


        End If

        ' Gross profit is written raw; the next three fields are derived from it.
        mstrData = mstrData & mRow.Item("Y_SORI").ToString & ","

        '粗利率
        If CDec(mRow.Item("Y_SORI")) = 0 Or _
            CDec(mRow.Item("Y_URKEI")) = 0 Then

            mstrData = mstrData & Format(0, "###0.00") & ","

        Else
            ' Gross margin rate, gross profit over sales times 100: 300 / 1200 writes 25.00.
            mstrData = mstrData & Format(CDec(mRow.Item("Y_SORI")) / CDec(mRow.Item("Y_URKEI")) * 100, "###0.00") & ","
        End If


        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        ' Share of the store's gross profit total, with the same zero fallbacks as the sales
        ' share.
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else

            If CDec(mRow.Item("Y_SORI")) = 0 Or _
                   CDec(ＴＲ.Item("Y_SORI")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(mRow.Item("Y_SORI")) / CDec(ＴＲ.Item("Y_SORI")) * 100, "###0.00") & ","


            End If


        End If

        ' Gross profit year-over-year; this is the last field and also ends with a comma.
        If CDec(mRow.Item("Y_SORI")) = 0 Or _
             CDec(mRow.Item("ZY_SORI")) = 0 Then

            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow.Item("Y_SORI")) / CDec(mRow.Item("ZY_SORI")) * 100, "###0.00") & ","


        End If

    End Sub



    ''' <summary>
    ''' Same seventeen fields, order and zero guards as the year method, reading the period columns
    ''' KK_ and their previous-year counterparts ZKK_.
    ''' </summary>
    Public Sub sub期間CSVﾃﾞｰﾀ設定()

        Dim decKyaku As Decimal
        Dim Key() As Object = New Object(1) {}
        Dim Key_N() As Object = New Object(0) {}
        Dim ＴＲ As DataRow

        mstrData = mstrData & mRow.Item("KK_KOSU").ToString & ","


        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")

        ＴＲ = gdtbkyaku.Rows.Find(Key)

        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            If CDec(mRow.Item("KK_KOSU")) = 0 Or _
               CDec(ＴＲ.Item("KK_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "#######0.0") & ","
            Else

                ' Same truncation to one decimal as the yearly figure: 7 / 3 = 2.333 becomes 2.3.
                Dim 変換後 As Decimal = 0
                Dim 変換後小数第一位切捨 As Decimal = 0
                '1人当り客数(期間)=(売上客数)÷(客数)
                '小数第二位以下は切捨
                変換後 = CDec(mRow.Item("KK_KOSU")) / CDec(ＴＲ.Item("KK_KYAKU")) * 10
                変換後小数第一位切捨 = Fix(変換後)
                変換後 = 変換後小数第一位切捨 / 10
                mstrData = mstrData & Format(変換後, "#######0.0") & ","

            End If
        End If

        '売上客数の店舗合計に対する比率
        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow.Item("KK_KOSU")) = 0 Or _
               CDec(ＴＲ.Item("KK_KOSU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(CDec(mRow.Item("KK_KOSU")) / CDec(ＴＲ.Item("KK_KOSU")) * 100, "###0.00") & ","
            End If
        End If

        '売上客数の対前年比
        If CDec(mRow.Item("KK_KOSU")) = 0 Or _
           CDec(mRow.Item("ZKK_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow.Item("KK_KOSU")) / CDec(mRow.Item("ZKK_KOSU")) * 100, "###0.00") & ","
        End If

        '店舗×客層の客数
        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")
        ＴＲ = gdtbkyaku.Rows.Find(Key)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & "0" & ","
            decKyaku = 0
        Else
            mstrData = mstrData & CDec(ＴＲ.Item("KK_KYAKU")) & ","
            ' As in the year method, this must run before the 9999 share and the
            ' sales-per-customer field read decKyaku.
            decKyaku = ＴＲ.Item("KK_KYAKU")

        End If

        '店舗×客層=９９９９にセットした値(対象:客数)
        '客数の比率　＝期間÷客数
        Key(0) = mRow.Item("TENPO")
        ' Same 9999 divisor row as the yearly share, read from its period count.
        Key(1) = 9999
        ＴＲ = gdtbkyaku.Rows.Find(Key)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If decKyaku = 0 Or _
               CDec(ＴＲ.Item("KK_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(decKyaku / CDec(ＴＲ.Item("KK_KYAKU")) * 100, "###0.00") & ","
            End If
        End If

        '客数の対前年比

        Key(0) = mRow.Item("TENPO")
        Key(1) = mRow.Item("KYKSO")

        ＴＲ = gdtbkyaku.Rows.Find(Key)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(ＴＲ.Item("KK_KYAKU")) = 0 Or _
               CDec(ＴＲ.Item("ZKK_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(ＴＲ.Item("KK_KYAKU")) / CDec(ＴＲ.Item("ZKK_KYAKU")) * 100, "###0.00") & ","

            End If
        End If



        '期間の売上額の取得
        mstrData = mstrData & mRow.Item("KK_URKEI").ToString & ","

        '客数あたりの売上額
        '売上額÷客数
        If CDec(mRow.Item("KK_URKEI")) = 0 Or _
           decKyaku = 0 Then

            mstrData = mstrData & "0" & ","
        Else
            ' Truncated like the yearly figure, so 500 / 3 writes 166.
            mstrData = mstrData & Fix(CDec(mRow.Item("KK_URKEI")) / decKyaku) & ","

        End If

        '売上額÷売上数量
        If CDec(mRow.Item("KK_URKEI")) = 0 Or _
          CDec(mRow.Item("KK_KOSU")) = 0 Then
            mstrData = mstrData & "0" & ","

        Else
            mstrData = mstrData & Fix(CDec(mRow.Item("KK_URKEI")) / CDec(mRow.Item("KK_KOSU"))) & ","

        End If

        '売上額の店舗合計に対する比率
        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","

        Else

            If CDec(mRow.Item("KK_URKEI")) = 0 Or _
               CDec(ＴＲ.Item("KK_URKEI")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(mRow.Item("KK_URKEI")) / CDec(ＴＲ.Item("KK_URKEI")) * 100, "###0.00") & ","


            End If


        End If


        '値引額
        mstrData = mstrData & mRow.Item("KK_NEBIKI").ToString & ","

        '売上額の対前年比
        If CDec(mRow.Item("KK_URKEI")) = 0 Or _
           CDec(mRow.Item("ZKK_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","

        Else
            mstrData = mstrData & Format(CDec(mRow.Item("KK_URKEI")) / CDec(mRow.Item("ZKK_URKEI")) * 100, "###0.00") & ","

        End If

        mstrData = mstrData & mRow.Item("KK_SORI").ToString & ","

        '粗利率
        If CDec(mRow.Item("KK_SORI")) = 0 Or _
           CDec(mRow.Item("KK_URKEI")) = 0 Then

            mstrData = mstrData & Format(0, "###0.00") & ","

        Else

            ' Period gross margin rate: gross profit over sales times 100.
            mstrData = mstrData & Format(CDec(mRow.Item("KK_SORI")) / CDec(mRow.Item("KK_URKEI")) * 100, "###0.00") & ","


        End If


        Key_N(0) = mRow.Item("TENPO")
        ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
        If ＴＲ Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else

            If CDec(mRow.Item("KK_SORI")) = 0 Or _
               CDec(ＴＲ.Item("KK_SORI")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","

            Else
                mstrData = mstrData & Format(CDec(mRow.Item("KK_SORI")) / CDec(ＴＲ.Item("KK_SORI")) * 100, "###0.00") & ","


            End If


        End If

        If CDec(mRow.Item("KK_SORI")) = 0 Or _
             CDec(mRow.Item("ZKK_SORI")) = 0 Then

            mstrData = mstrData & Format(0, "###0.00") & ","

        Else

            mstrData = mstrData & Format(CDec(mRow.Item("KK_SORI")) / CDec(mRow.Item("ZKK_SORI")) * 100, "###0.00") & ","
        End If


    End Sub


    ''' <summary>
    ''' Runs every row of gudtOutTable_1, first to last, through subRowData_Syori with the same
    ''' intType. With zero rows the loop body never runs and the summary tables are left unchanged.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        '**************************************************************************************************
        '**　機能　：　gudtOutTable_1のデータをdtbMainテーブルに集計
        '***************************************************************************************************

        Dim intrcnt As Integer
        Dim inti As Integer

        ' The count is read once before the loop, so rows added to the table during the loop are
        ' not visited.
        intrcnt = gFrm集計明細.gudtOutTable_1.Rows.Count

        For inti = 0 To intrcnt - 1

            '明細表データ１行目からセット
            Call subRowData_Syori(intType, gFrm集計明細.gudtOutTable_1.Rows(inti))

        Next

    End Sub

    ''' <summary>
    ''' Copies one detail row into the shared gItemData. It then adds it into gdtbMain under its own
    ''' store when gblnItemTenpo is set, and into the per-store gdtbTenpoTotal row when intTYpe is
    ''' 1. When gblnAllTenpo is set it does both again under store code 99999. Each target row is
    ''' found by key and then created or updated.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)

        '**************************************************************************************************
        '**　機能　：　ユーザーテーブル（gItemData）データをdtbMainテーブルに集計
        '***************************************************************************************************

        Dim Key() As Object = New Object(1) {}
        Dim Key_N() As Object = New Object(0) {}
        Dim ＴＲ As DataRow


        gItemData.intTenpo = dROW.Item("GTENPO")         '店舗コード 
        gItemData.intKykso = dROW.Item("GKYKSO")         '客層区分
        gItemData.decKosu = dROW.Item("URIALL_KOSU")     '客数
        gItemData.decUrkei = dROW.Item("URIALL_URKEI")   '売上額
        gItemData.decNebiki = dROW.Item("URIALL_UNEBIK") '値引額
        gItemData.decArari = dROW.Item("URIALL_SORI")    '粗利額

        ' The per-store total step below runs whether or not this flag is set.
        If gblnItemTenpo Then
            Key(0) = gItemData.intTenpo
            Key(1) = gItemData.intKykso

            ＴＲ = gdtbMain.Rows.Find(Key)
            If ＴＲ Is Nothing Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, ＴＲ)
            End If
        End If


        ' Only intTYpe 1 adds into gdtbTenpoTotal; any other value skips this step.
        Select Case intTYpe
            Case 1 '月計

                Key_N(0) = gItemData.intTenpo
                ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
                If ＴＲ Is Nothing Then
                    Call subTenpoTotal_Insert(intTYpe)
                Else
                    Call subTenpoTotal_Update(intTYpe, ＴＲ)
                End If

        End Select

        If gblnAllTenpo Then
            ' Overwrites the shared store code, so gItemData carries 99999 from here on and
            ' subMain_Insert keys a new gdtbMain row with it. The per-store steps above must stay
            ' before this line.
            gItemData.intTenpo = 99999
            Key(0) = gItemData.intTenpo
            Key(1) = gItemData.intKykso
            '全店合計
            ＴＲ = gdtbMain.Rows.Find(Key)
            If ＴＲ Is Nothing Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, ＴＲ)
            End If

        ' This runs after the overwrite and only when gblnAllTenpo is set, so it totals into the
        ' 99999 row of gdtbTenpoTotal and never adds the row into the store's total twice.
        Select Case intTYpe
            Case 1 '月計
                Key_N(0) = gItemData.intTenpo
                ＴＲ = gdtbTenpoTotal.Rows.Find(Key_N)
                If ＴＲ Is Nothing Then
                    Call subTenpoTotal_Insert(intTYpe)
                Else
                    Call subTenpoTotal_Update(intTYpe, ＴＲ)
                End If
        End Select

        End If

    End Sub


    ''' <summary>
    ''' Creates a gdtbMain row keyed by gItemData's store and segment and passes it to
    ''' subMain_Update before attaching it. The callers add it only after Find returned nothing for
    ''' that key, since Rows.Add throws on a duplicate primary key.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)

        Dim r As DataRow

        r = gdtbMain.NewRow
        r.Item("TENPO") = gItemData.intTenpo
        r.Item("KYKSO") = gItemData.intKykso
        Call subMain_Update(intType, r)

        gdtbMain.Rows.Add(r)

    End Sub

End Class
