' Appends one CSV record's fields for the current row mRow to the shared string mstrData, using
' either the monthly M_/ZM_ columns or the quarterly K_/ZK_ columns. Each method copies count,
' sales, discount and SORI values straight from mRow and derives ratios from partner rows found in
' gdtbkyaku (keyed by TENPO and KYKSO) and gdtbTenpoTotal (keyed by TENPO). A caller must set mRow
' and load both tables with primary keys before calling, and owns mstrData, which both methods
' only append to. Every ratio falls back to a formatted zero when a lookup misses or an operand is
' zero, so each branch writes a field and the column count stays fixed.
Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

    '
    ' 概要: 月次CSVデータをに出力するデータを設定します。
    '
    Public Sub sub月次CSVﾃﾞｰﾀ設定()
        ' Writes 17 comma-terminated fields in a fixed order, so the record ends with a trailing
        ' comma and anything appended after this call continues the same line. Kyaku_count carries
        ' the customer count found for the fifth field into the sixth and ninth fields.
        Dim Kyaku_count As Decimal
        Dim Tdata(1) As Object
        Dim Ndata(0) As Object


        mstrData = mstrData & mRow("M_KOSU").ToString & ","


        Tdata(0) = mRow("TENPO")
        Tdata(1) = mRow("KYKSO")
        ' Find matches Tdata against gdtbkyaku's primary key, so that key must be TENPO then KYKSO
        ' in that order; Nothing means there is no row for this combination.
        Dim Kei_Row As DataRow = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        ElseIf CDec(mRow("M_KOSU")) = 0 Or CDec(Kei_Row.Item("M_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            Dim decPER As Decimal = 0
            Dim decPER_FIX As Decimal = 0
            ' Scaling by 10, truncating with Fix and dividing back cuts the ratio to one decimal
            ' instead of letting Format round it: M_KOSU 257 and M_KYAKU 60 give 42.83, then 42,
            ' then 4.2, where Format alone would show 4.3.
            decPER = (CDec(mRow("M_KOSU")) / CDec(Kei_Row.Item("M_KYAKU"))) * 10
            decPER_FIX = Fix(decPER)
            decPER = decPER_FIX / 10
            mstrData = mstrData & Format(decPER, "#######0.0") & ","
        End If

        Ndata(0) = mRow("TENPO")             '今回キーの店、条件項目をセット
        ' gdtbTenpoTotal is keyed by TENPO alone, so its row is the denominator for the KOSU,
        ' URKEI and SORI share fields below.
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("M_KOSU")) = 0 Or CDec(Kei_Row.Item("M_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Share of the TENPO total as a percentage, rounded by Format to two decimals: 257 of
            ' 1000 gives 25.70.
            mstrData = mstrData & Format((CDec(mRow("M_KOSU")) / CDec(Kei_Row.Item("M_KOSU"))) * 100, "###0.00") & ","
        End If

        ' Compares with the ZM_ columns of the same row; a zero in either operand writes 0.00
        ' instead of dividing.
        If CDec(mRow("M_KOSU")) = 0 Or CDec(mRow("ZM_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("M_KOSU")) / CDec(mRow("ZM_KOSU"))) * 100, "###0.00") & ","
        End If

        Tdata(0) = mRow("TENPO")
        Tdata(1) = mRow("KYKSO")

        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        ' Kyaku_count is assigned on both branches, so the later per-customer fields get 0 when
        ' the customer row is missing.
        If Kei_Row Is Nothing Then
            mstrData = mstrData & "0" & ","
            Kyaku_count = 0
        Else
            mstrData = mstrData & CDec(Kei_Row.Item("M_KYAKU")) & ","
            Kyaku_count = CDec(Kei_Row.Item("M_KYAKU"))
        End If


        Tdata(0) = mRow("TENPO")
        ' This lookup uses KYKSO 9999 for the same TENPO, and this row's customer count is written
        ' as a percentage of that row's M_KYAKU. Tdata(1) keeps 9999 afterwards, so any later
        ' customer lookup must reset it.
        Tdata(1) = 9999

        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf Kyaku_count = 0 Or CDec(Kei_Row.Item("M_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((Kyaku_count / CDec(Kei_Row.Item("M_KYAKU"))) * 100, "###0.00") & ","
        End If

        ' 全店比較客数 前年比較表専用
        Tdata(0) = mRow("TENPO")
        ' Resetting KYKSO matters here because the previous lookup left 9999 in Tdata(1).
        Tdata(1) = mRow("KYKSO")
        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(Kei_Row.Item("M_KYAKU")) = 0 Or CDec(Kei_Row.Item("ZM_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(Kei_Row.Item("M_KYAKU")) / CDec(Kei_Row.Item("ZM_KYAKU"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("M_URKEI").ToString & ","

        If CDec(mRow("M_URKEI")) = 0 Or Kyaku_count = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            ' Fix truncates toward zero, so M_URKEI 100000 over 70 customers writes 1428, not
            ' 1429; unlike the percentage fields, this and the next field are written without
            ' Format.
            mstrData = mstrData & Fix(CDec(mRow("M_URKEI")) / Kyaku_count) & ","
        End If

        If CDec(mRow("M_URKEI")) = 0 Or CDec(mRow("M_KOSU")) = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            ' Sales per item (点単価) is sales divided by the item count, cut to a whole number. For
            ' example, 120000 / 257 = 466.9, which gives 466.
            mstrData = mstrData & Fix(CDec(mRow("M_URKEI")) / CDec(mRow("M_KOSU"))) & ","
        End If

        Ndata(0) = mRow("TENPO")                          '今回キーの店、条件項目をセット
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            ' A missing TENPO total row writes 0.00 here as well, keeping the field in place.
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("M_URKEI")) = 0 Or CDec(Kei_Row.Item("M_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("M_URKEI")) / CDec(Kei_Row.Item("M_URKEI"))) * 100, "###0.00") & ","
        End If

        ' M_NEBIKI is copied as is, with no zero check or formatting.
        mstrData = mstrData & mRow("M_NEBIKI").ToString & ","

        If CDec(mRow("M_URKEI")) = 0 Or CDec(mRow("ZM_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("M_URKEI")) / CDec(mRow("ZM_URKEI"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("M_SORI").ToString & ","

        If CDec(mRow("M_SORI")) = 0 Or CDec(mRow("M_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Divides M_SORI by this row's own M_URKEI, unlike the next field, which divides by
            ' the TENPO total's M_SORI.
            mstrData = mstrData & Format((CDec(mRow("M_SORI")) / CDec(mRow("M_URKEI"))) * 100, "###0.00") & ","
        End If

        Ndata(0) = mRow("TENPO")                          '今回キーの店、条件項目をセット
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("M_SORI")) = 0 Or CDec(Kei_Row.Item("M_SORI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("M_SORI")) / CDec(Kei_Row.Item("M_SORI"))) * 100, "###0.00") & ","
        End If

        If CDec(mRow("M_SORI")) = 0 Or CDec(mRow("ZM_SORI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Last field of the record, still followed by a comma.
            mstrData = mstrData & Format((CDec(mRow("M_SORI")) / CDec(mRow("ZM_SORI"))) * 100, "###0.00") & ","
        End If

    End Sub
    '
    ' 概要: 4半期CSVデータをに出力するデータを設定します。
    '
    Public Sub sub4半期CSVﾃﾞｰﾀ設定()
        ' Mirrors the monthly routine field for field, reading K_ and ZK_ columns in place of M_
        ' and ZM_, so both record kinds share one column layout; changing the field order in one
        ' method needs the same change in the other to keep them aligned.
        Dim Kyaku_count As Decimal
        Dim Tdata(1) As Object
        Dim Ndata(0) As Object
        mstrData = mstrData & mRow("K_KOSU").ToString & ","

        Tdata(0) = mRow("TENPO")
        Tdata(1) = mRow("KYKSO")
        Dim Kei_Row As DataRow = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        ElseIf CDec(mRow("K_KOSU")) = 0 Or CDec(Kei_Row.Item("K_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
        Else
            Dim decPER As Decimal = 0
            Dim decPER_FIX As Decimal = 0
            ' Same truncation to one decimal: K_KOSU 95 and K_KYAKU 40 give 23.75, then 23, then
            ' 2.3.
            decPER = (CDec(mRow("K_KOSU")) / CDec(Kei_Row.Item("K_KYAKU"))) * 10
            decPER_FIX = Fix(decPER)
            decPER = decPER_FIX / 10
            mstrData = mstrData & Format(decPER, "#######0.0") & ","
        End If

        Ndata(0) = mRow("TENPO")             '今回キーの店、条件項目をセット
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("K_KOSU")) = 0 Or CDec(Kei_Row.Item("K_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Percentage of the TENPO total's K_KOSU, rounded to two decimals by Format.
            mstrData = mstrData & Format((CDec(mRow("K_KOSU")) / CDec(Kei_Row.Item("K_KOSU"))) * 100, "###0.00") & ","
        End If

        If CDec(mRow("K_KOSU")) = 0 Or CDec(mRow("ZK_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("K_KOSU")) / CDec(mRow("ZK_KOSU"))) * 100, "###0.00") & ","
        End If

        Tdata(0) = mRow("TENPO")
        Tdata(1) = mRow("KYKSO")

        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & "0" & ","
            Kyaku_count = 0
        Else
            ' Kyaku_count keeps this K_KYAKU for the KYKSO 9999 share and the per-customer sales
            ' below.
            mstrData = mstrData & CDec(Kei_Row.Item("K_KYAKU")) & ","
            Kyaku_count = CDec(Kei_Row.Item("K_KYAKU"))
        End If


        Tdata(0) = mRow("TENPO")
        ' Lookup of the KYKSO 9999 row for this TENPO; Tdata(1) must be reset before the next
        ' customer lookup, as it is below.
        Tdata(1) = 9999

        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf Kyaku_count = 0 Or CDec(Kei_Row.Item("K_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((Kyaku_count / CDec(Kei_Row.Item("K_KYAKU"))) * 100, "###0.00") & ","
        End If

        ' 全店比較客数 前年比較表専用
        Tdata(0) = mRow("TENPO")
        ' Restores KYKSO after the 9999 lookup so this compares K_KYAKU with ZK_KYAKU of the row's
        ' own customer entry.
        Tdata(1) = mRow("KYKSO")
        Kei_Row = gdtbkyaku.Rows.Find(Tdata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(Kei_Row.Item("K_KYAKU")) = 0 Or CDec(Kei_Row.Item("ZK_KYAKU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(Kei_Row.Item("K_KYAKU")) / CDec(Kei_Row.Item("ZK_KYAKU"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("K_URKEI").ToString & ","

        If CDec(mRow("K_URKEI")) = 0 Or Kyaku_count = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            ' Truncated sales per customer using the K_KYAKU captured in Kyaku_count; 0 when
            ' either operand is zero or the customer row was missing.
            mstrData = mstrData & Fix(CDec(mRow("K_URKEI")) / Kyaku_count) & ","
        End If

        If CDec(mRow("K_URKEI")) = 0 Or CDec(mRow("K_KOSU")) = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            ' Truncated with Fix like the monthly field: 90000 over 257 writes 350.
            mstrData = mstrData & Fix(CDec(mRow("K_URKEI")) / CDec(mRow("K_KOSU"))) & ","
        End If

        Ndata(0) = mRow("TENPO")                          '今回キーの店、条件項目をセット
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("K_URKEI")) = 0 Or CDec(Kei_Row.Item("K_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("K_URKEI")) / CDec(Kei_Row.Item("K_URKEI"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("K_NEBIKI").ToString & ","

        If CDec(mRow("K_URKEI")) = 0 Or CDec(mRow("ZK_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("K_URKEI")) / CDec(mRow("ZK_URKEI"))) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("K_SORI").ToString & ","

        If CDec(mRow("K_SORI")) = 0 Or CDec(mRow("K_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' K_SORI as a percentage of this row's own K_URKEI; a zero in either writes 0.00.
            mstrData = mstrData & Format((CDec(mRow("K_SORI")) / CDec(mRow("K_URKEI"))) * 100, "###0.00") & ","
        End If

        Ndata(0) = mRow("TENPO")                          '今回キーの店、条件項目をセット
        Kei_Row = gdtbTenpoTotal.Rows.Find(Ndata)

        If Kei_Row Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        ElseIf CDec(mRow("K_SORI")) = 0 Or CDec(Kei_Row.Item("K_SORI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CDec(mRow("K_SORI")) / CDec(Kei_Row.Item("K_SORI"))) * 100, "###0.00") & ","
        End If

        If CDec(mRow("K_SORI")) = 0 Or CDec(mRow("ZK_SORI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Last field of the quarterly record, also followed by a comma.
            mstrData = mstrData & Format((CDec(mRow("K_SORI")) / CDec(mRow("ZK_SORI"))) * 100, "###0.00") & ","
        End If

    End Sub

End Class
