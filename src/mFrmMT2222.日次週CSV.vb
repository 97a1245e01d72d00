' Builds one CSV line per row of gdtbMain for the reporting period chosen in gintRbnFlag2.
' fncCSV行データ作成 stores the row in the shared field mRow, resets the shared buffer mstrData and
' writes the store and class columns. It then calls a period routine, which appends that period's
' figures to mstrData. The function returns the finished buffer. The daily and weekly routines
' read the row itself, the per-class customer table gdtbkyaku (keyed by TENPO and KYKSO) and the
' per-store total table gdtbTenpoTotal (keyed by TENPO). The period routines take no parameters,
' so they are only meaningful after fncCSV行データ作成 has set mRow and cleared mstrData.
Imports MT2222.ModMT2222_Main

Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

#Region "CSV行データ作成"
    ''' <summary>
    ''' Builds the CSV text of one gdtbMain row: the four key columns, then the period's figures,
    ''' each followed by a comma. The CSV writer and the report's detail lines both use it.
    ''' mRow and mstrData are class fields, so the parameterless period routines can reach them.
    ''' </summary>
    Public Function fncCSV行データ作成(ByVal dRow As DataRow) As String
        mRow = dRow
        mstrData = ""

        ' A row whose TENPO is 99999 gets an empty store-code column and the fixed label 店舗合計
        ' instead of a looked-up store name, so the line still has four key columns.
        If CInt(mRow("TENPO")) = 99999 Then
            mstrData = mstrData & "," '店舗
            mstrData = mstrData & "店舗合計" & ","
        Else
            mstrData = mstrData & mRow("TENPO").ToString & ","
            mstrData = mstrData & gFnc店舗名称取得(CInt(mRow("TENPO"))) & "," '店舗名称
        End If

        mstrData = mstrData & mRow("KYKSO").ToString & "," 'クラス
        mstrData = mstrData & gFnc客層名称取得(CInt(mRow("KYKSO"))) & "," 'クラス名称

        ' Values 1 to 6 select the period routine. Any other value appends no figures, so the line
        ' keeps only the four key columns.
        Select Case gintRbnFlag2
            Case 1
                Call sub日次CSVﾃﾞｰﾀ設定()
            Case 2
                Call sub週CSVﾃﾞｰﾀ設定()
            Case 3
                Call sub月次CSVﾃﾞｰﾀ設定()
            Case 4
                Call sub4半期CSVﾃﾞｰﾀ設定()
            Case 5
                Call sub年次CSVﾃﾞｰﾀ設定()
            Case 6
                Call sub期間CSVﾃﾞｰﾀ設定()
        End Select

        Return mstrData
    End Function
#End Region

#Region "日次CSVﾃﾞｰﾀ設定"
    ''' <summary>
    ''' Appends seventeen comma-terminated columns from the D_ (current) and ZD_ (comparison)
    ''' fields, in a fixed order that is the CSV layout. Every ratio writes zero when a lookup finds
    ''' no row or either operand is zero, so no division by zero can occur. sub週CSVﾃﾞｰﾀ設定 mirrors
    ''' this column for column, so a layout change must be made in both routines.
    ''' </summary>
    Public Sub sub日次CSVﾃﾞｰﾀ設定()
        Dim ldecURI_Taisyo As Decimal
        Dim Key(1) As Object
        Dim keyTenpo(0) As Object
        Dim lRowKyaku As DataRow
        mstrData = mstrData & mRow("D_KOSU").ToString & ","


        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        ' Finds the customer-count row for the same store and class. If there is none, items per
        ' customer is written as 0.0.
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            If CDec(mRow("D_KOSU")) = 0 Or CDec(lRowKyaku("D_KYAKU")) = 0 Then         '変数の値０
                mstrData = mstrData & Format(0, "#######0.0") & ","
            Else
                Dim ldecCalc As Decimal
                ldecCalc = 0
                Dim ldecCalc2 As Decimal
                ldecCalc2 = 0
                ' Multiplying by 10, truncating with Fix and dividing by 10 cuts the value to one
                ' decimal instead of rounding. For example, 125 / 40 = 3.125 becomes 31.25, then
                ' 31, then 3.1. Format therefore never rounds this column up.
                ldecCalc = CDec(mRow("D_KOSU")) / CDec(lRowKyaku("D_KYAKU")) * 10
                ldecCalc2 = Fix(ldecCalc)
                ldecCalc = ldecCalc2 / 10

                mstrData = mstrData & Format(ldecCalc, "#######0.0") & ","
            End If
        End If

        keyTenpo(0) = mRow("TENPO")
        ' Looks up the store total by TENPO alone. This class's count is written as a percentage
        ' of it, with Format rounding to two decimals: for example, 30 / 120 * 100 gives 25.00.
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("D_KOSU")) = 0 Or CDec(lRowKyaku("D_KOSU")) = 0 Then         '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format((CDec(mRow("D_KOSU")) / CDec(lRowKyaku("D_KOSU"))) * 100, "###0.00") & ","
            End If
        End If

        ' Compares the current count with the ZD_KOSU column of the same row as a percentage. No
        ' lookup is needed here.
        If CDec(mRow("D_KOSU")) = 0 Or CDec(mRow("ZD_KOSU")) = 0 Then         '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("D_KOSU")) / CDec(mRow("ZD_KOSU"))) * 100, "###0.00") & ","
        End If

        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        ' ldecURI_Taisyo receives the customer count, not a sales figure. It is the denominator
        ' for the share-of-class-9999 column and for sales per customer. Setting it to 0 when no
        ' row exists makes both of those columns zero.
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & "0,"
            ldecURI_Taisyo = 0
        Else
            ' The count is written unformatted, unlike the ratio columns around it.
            mstrData = mstrData & CDec(lRowKyaku("D_KYAKU")) & ","
            ldecURI_Taisyo = CDec(lRowKyaku("D_KYAKU"))
        End If

        Key(0) = mRow("TENPO")
        ' Uses class key 9999 with the same store to find a second customer row. This class's
        ' customer count is expressed as a percentage of that row's count.
        Key(1) = 9999
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If ldecURI_Taisyo = 0 Or CDec(lRowKyaku("D_KYAKU")) = 0 Then               '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format((ldecURI_Taisyo / CDec(lRowKyaku("D_KYAKU"))) * 100, "###0.00") & ","
            End If
        End If

        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Both operands come from the customer row, comparing D_KYAKU with ZD_KYAKU. A zero in
            ' either gives 0.00.
            If CDec(lRowKyaku("D_KYAKU")) = 0 Or CDec(lRowKyaku("ZD_KYAKU")) = 0 Then   '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format((CDec(lRowKyaku("D_KYAKU")) / CDec(lRowKyaku("ZD_KYAKU"))) * 100, "###0.00") & ","
            End If
        End If

        mstrData = mstrData & mRow("D_URKEI").ToString & ","

        If CDec(mRow("D_URKEI")) = 0 Or ldecURI_Taisyo = 0 Then               '変数の値０
            mstrData = mstrData & "0,"
        Else
            ' Sales per customer is truncated toward zero by Fix and written with no decimals. For
            ' example, 10000 / 3 = 3333.33 is written as 3333.
            mstrData = mstrData & Fix(CDec(mRow("D_URKEI")) / ldecURI_Taisyo) & ","
        End If

        If CDec(mRow("D_URKEI")) = 0 Or CDec(mRow("D_KOSU")) = 0 Then               '変数の値０
            mstrData = mstrData & "0,"
        Else
            ' Sales per item is also truncated. For example, 1999 / 4 = 499.75 is written as 499.
            mstrData = mstrData & Fix(CDec(mRow("D_URKEI")) / CDec(mRow("D_KOSU"))) & ","
        End If

        keyTenpo(0) = mRow("TENPO")
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("D_URKEI")) = 0 Or CDec(lRowKyaku("D_URKEI")) = 0 Then        '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Gives this class's share of the store's total sales as a percentage.
                mstrData = mstrData & Format((CDec(mRow("D_URKEI")) / CDec(lRowKyaku("D_URKEI"))) * 100, "###0.00") & ","
            End If
        End If

        ' The discount figure is passed through with no ratio derived from it.
        mstrData = mstrData & mRow("D_NEBIKI").ToString & ","

        If CDec(mRow("D_URKEI")) = 0 Or CDec(mRow("ZD_URKEI")) = 0 Then        '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("D_URKEI")) / CDec(mRow("ZD_URKEI"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("D_SORI").ToString & ","

        If CDec(mRow("D_SORI")) = 0 Or CDec(mRow("D_URKEI")) = 0 Then          '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Gives D_SORI as a percentage of the same row's D_URKEI. For example, 250 / 1000 *
            ' 100 is written as 25.00.
            mstrData = mstrData & Format((CDec(mRow("D_SORI")) / CDec(mRow("D_URKEI"))) * 100, "###0.00") & ","
        End If

        keyTenpo(0) = mRow("TENPO")
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("D_SORI")) = 0 Or CDec(lRowKyaku("D_SORI")) = 0 Then          '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Gives this class's share of the store's D_SORI total, using a fresh lookup with
                ' the same TENPO key.
                mstrData = mstrData & Format((CDec(mRow("D_SORI")) / CDec(lRowKyaku("D_SORI"))) * 100, "###0.00") & ","
            End If
        End If

        ' The last column also ends in a comma, so every data line ends with a trailing comma.
        If CDec(mRow("D_SORI")) = 0 Or CDec(mRow("ZD_SORI")) = 0 Then          '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("D_SORI")) / CDec(mRow("ZD_SORI"))) * 100, "###0.00") & ","
        End If
    End Sub
#End Region

#Region "週CSVﾃﾞｰﾀ設定"
    ''' <summary>
    ''' Produces the same seventeen columns as the daily routine, in the same order, from the W_ and
    ''' ZW_ fields. The zero-fallback rule and the truncation and rounding choices are the same.
    ''' </summary>
    Public Sub sub週CSVﾃﾞｰﾀ設定()
        Dim ldecURI_Taisyo As Decimal
        Dim Key(1) As Object
        Dim keyTenpo(0) As Object
        Dim lRowKyaku As DataRow
        mstrData = mstrData & mRow("W_KOSU").ToString & ","


        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        ' A missing customer row or a zero weekly count writes 0.0 rather than dividing.
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            If CDec(mRow("W_KOSU")) = 0 Or CDec(lRowKyaku("W_KYAKU")) = 0 Then         '変数の値０
                mstrData = mstrData & Format(0, "#######0.0") & ","
            Else
                Dim ldecCalc As Decimal
                ldecCalc = 0
                Dim ldecCalc2 As Decimal
                ldecCalc2 = 0
                ' Same one-decimal truncation as the daily items per customer.
                ldecCalc = CDec(mRow("W_KOSU")) / CDec(lRowKyaku("W_KYAKU")) * 10
                ldecCalc2 = Fix(ldecCalc)
                ldecCalc = ldecCalc2 / 10

                mstrData = mstrData & Format(ldecCalc, "#######0.0") & ","
            End If
        End If

        keyTenpo(0) = mRow("TENPO")
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("W_KOSU")) = 0 Or CDec(lRowKyaku("W_KOSU")) = 0 Then          '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Gives the weekly count as a percentage of the store's weekly total.
                mstrData = mstrData & Format((CDec(mRow("W_KOSU")) / CDec(lRowKyaku("W_KOSU"))) * 100, "###0.00") & ","
            End If
        End If

        If CDec(mRow("W_KOSU")) = 0 Or CDec(mRow("ZW_KOSU")) = 0 Then          '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Compares the weekly count with ZW_KOSU in the same row.
            mstrData = mstrData & Format((CDec(mRow("W_KOSU")) / CDec(mRow("ZW_KOSU"))) * 100, "###0.00") & ","
        End If

        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & "0,"
            ldecURI_Taisyo = 0
        Else
            mstrData = mstrData & CDec(lRowKyaku("W_KYAKU")) & ","
            ' The weekly customer count becomes the denominator for the class-9999 share and for
            ' weekly sales per customer.
            ldecURI_Taisyo = CDec(lRowKyaku("W_KYAKU"))
        End If

        Key(0) = mRow("TENPO")
        Key(1) = 9999
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If ldecURI_Taisyo = 0 Or CDec(lRowKyaku("W_KYAKU")) = 0 Then                '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' A zero customer count, whether from a missing row or a stored zero, gives 0.00
                ' here.
                mstrData = mstrData & Format((ldecURI_Taisyo / CDec(lRowKyaku("W_KYAKU"))) * 100, "###0.00") & ","
            End If
        End If

        Key(0) = mRow("TENPO")
        Key(1) = mRow("KYKSO")
        lRowKyaku = gdtbkyaku.Rows.Find(Key)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(lRowKyaku("W_KYAKU")) = 0 Or CDec(lRowKyaku("ZW_KYAKU")) = 0 Then   '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Compares the weekly customer count with ZW_KYAKU from the same customer row.
                mstrData = mstrData & Format((CDec(lRowKyaku("W_KYAKU")) / CDec(lRowKyaku("ZW_KYAKU"))) * 100, "###0.00") & ","
            End If
        End If

        mstrData = mstrData & mRow("W_URKEI").ToString & ","

        If CDec(mRow("W_URKEI")) = 0 Or ldecURI_Taisyo = 0 Then                 '変数の値０
            mstrData = mstrData & "0,"
        Else
            ' Fix truncates weekly sales per customer to a whole number.
            mstrData = mstrData & Fix(CDec(mRow("W_URKEI")) / ldecURI_Taisyo) & ","
        End If

        If CDec(mRow("W_URKEI")) = 0 Or CDec(mRow("W_KOSU")) = 0 Then                 '変数の値０
            mstrData = mstrData & "0,"
        Else
            ' Weekly sales per item, truncated the same way.
            mstrData = mstrData & Fix(CDec(mRow("W_URKEI")) / CDec(mRow("W_KOSU"))) & ","
        End If

        keyTenpo(0) = mRow("TENPO")
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("W_URKEI")) = 0 Or CDec(lRowKyaku("W_URKEI")) = 0 Then                '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Gives the share of the store's weekly sales total.
                mstrData = mstrData & Format((CDec(mRow("W_URKEI")) / CDec(lRowKyaku("W_URKEI"))) * 100, "###0.00") & ","
            End If
        End If

        mstrData = mstrData & mRow("W_NEBIKI").ToString & ","

        If CDec(mRow("W_URKEI")) = 0 Or CDec(mRow("ZW_URKEI")) = 0 Then                '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Compares weekly sales with ZW_URKEI in the same row.
            mstrData = mstrData & Format((CDec(mRow("W_URKEI")) / CDec(mRow("ZW_URKEI"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("W_SORI").ToString & ","

        If CDec(mRow("W_SORI")) = 0 Or CDec(mRow("W_URKEI")) = 0 Then          '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Gives W_SORI as a percentage of W_URKEI, rounded to two decimals by Format.
            mstrData = mstrData & Format((CDec(mRow("W_SORI")) / CDec(mRow("W_URKEI"))) * 100, "###0.00") & ","
        End If

        keyTenpo(0) = mRow("TENPO")
        lRowKyaku = gdtbTenpoTotal.Rows.Find(keyTenpo)
        If lRowKyaku Is Nothing Then                                        '変数部分なし
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("W_SORI")) = 0 Or CDec(lRowKyaku("W_SORI")) = 0 Then           '変数の値０
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                ' Gives the share of the store's weekly W_SORI total.
                mstrData = mstrData & Format((CDec(mRow("W_SORI")) / CDec(lRowKyaku("W_SORI"))) * 100, "###0.00") & ","
            End If
        End If

        If CDec(mRow("W_SORI")) = 0 Or CDec(mRow("ZW_SORI")) = 0 Then              '変数の値０
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Ends the weekly columns with a trailing comma, matching the daily layout.
            mstrData = mstrData & Format((CDec(mRow("W_SORI")) / CDec(mRow("ZW_SORI"))) * 100, "###0.00") & ","
        End If
    End Sub
#End Region

End Class
