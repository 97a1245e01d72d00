Imports System.Linq
Imports System.Text.RegularExpressions

''' <summary>
''' F8 ＣＳＶ: the extraction of both years and the filters of the screen definition's items,
''' through the program's own code against the stand-in database.
''' </summary>
Public Class ExtractionTests
    Inherits ProgramTest

    ''' <summary>
    ''' Path the save dialog is answered with in the F8 tests; F8 deletes it before each key press,
    ''' so a file found afterwards was written by that press.
    ''' </summary>
    Private ReadOnly mstrCsv As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2222_extraction.csv")

#Region "Shared data loader and steps"
    ''' <summary>
    ''' Inserts one sales row into urtzm; the optional amounts, codes and register default to 0 and
    ''' the part number to an empty string, so a caller that gives only date, store, segment and
    ''' quantity gets a row with zero amounts.
    ''' </summary>
    Private Sub Uri(ByVal intYmd As Integer, ByVal intTenpo As Integer, ByVal intKykso As Integer, ByVal decKosu As Decimal,
                    Optional ByVal decUrkei As Decimal = 0, Optional ByVal decNebik As Decimal = 0, Optional ByVal decSori As Decimal = 0,
                    Optional ByVal intBumon As Integer = 0, Optional ByVal intItaku As Integer = 0,
                    Optional ByVal strHinban As String = "", Optional ByVal intRegi As Integer = 0)
        ' Sql binds values by position, the i-th value to @pi, so the argument order here has to
        ' follow the column list; decNebik goes into unebik.
        Sql("INSERT INTO urtzm (uriymd, tenpo, kykso, kosu, urkei, unebik, sori, bumon, itaku, hinban, regi) " &
            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
            intYmd, intTenpo, intKykso, decKosu, decUrkei, decNebik, decSori, intBumon, intItaku, strHinban, intRegi)
    End Sub

    Private Sub Kyaku(ByVal intYmd As Integer, ByVal intTenpo As Integer, ByVal intKykso As Integer, ByVal decKsuu As Decimal)
        ' Every customer-count row is written with register 1.
        Sql("INSERT INTO kyaku (uriymd, tenpo, kykso, regi, ksuu) VALUES (@p0, @p1, @p2, 1, @p3)", intYmd, intTenpo, intKykso, decKsuu)
    End Sub

    ''' <summary>Chooses the period and reference date, presses F8 and returns the written file's lines (Nothing if none).</summary>
    Private Function F8(ByVal dlg As Frmプリント範囲.mFrmプリント範囲, ByVal intPeriod As Integer, ByVal strDate As String,
                        Optional ByVal strDateTo As String = Nothing) As String()
        ' Index intPeriod - 1 picks the period button, so 1 to 6 give 日次, 週, 月次, 4半期, 年次 and 期間 in
        ' that order, as the titles in the period test show; any other value throws.
        Dim rbn() As RadioButton = {dlg.rbn2_1, dlg.rbn2_2, dlg.rbn2_3, dlg.rbn2_4, dlg.rbn2_5, dlg.rbn2_6}
        rbn(intPeriod - 1).Checked = True
        dlg.txt日付From.Text = strDate
        ' The dates are set through Text, without EnterText's focus move; when strDateTo is
        ' omitted the To date equals the From date.
        dlg.txt日付To.Text = If(strDateTo, strDate)
        IO.File.Delete(mstrCsv)
        PressKey(dlg, Keys.F8)
        ' Nothing when no file was written, as after a cancelled save.
        Return If(IO.File.Exists(mstrCsv), IO.File.ReadAllLines(mstrCsv, ShiftJis), Nothing)
    End Function

    ''' <summary>Current and previous sales quantity of the (store, segment) row the last F8 extracted.</summary>
    Private Function Kosu(ByVal intTenpo As Integer, ByVal intKykso As Integer) As String
        ' Find with two key values needs gdtbMain's primary key to have two columns, matched here
        ' as store then segment; store 99999 holds the 店舗合計 rows.
        Dim row As DataRow = gdtbMain.Rows.Find(New Object() {intTenpo, intKykso})
        Return If(row Is Nothing, "-", row("D_KOSU").ToString & "/" & row("ZD_KOSU").ToString)
    End Function

    ''' <summary>Sets field intField (2 Flag, 12 ToTxtFlag, 13 InitFrom, 14 InitTo, 15 NnsMaxByte) of an item of the screen definition.</summary>
    Private Shared Function Item(ByVal strXml As String, ByVal strTag As String, ByVal intField As Integer, ByVal strValue As String) As String
        ' The pattern keeps the tag and the first intField comma-ended fields, counted from 0, and
        ' replaces the next field: for "<T>a,b,c,d" and intField 2 the group is "<T>a,b," and c
        ' becomes strValue. The braces in "${1}" end the group number before strValue, whose text
        ' starts with digits.
        Return Regex.Replace(strXml, "(<" & strTag & ">(?:[^,]*,){" & intField & "})[^,]*", "${1}" & strValue)
    End Function
#End Region

    ''' <summary>
    ''' Header line of the CSV, its third line; like each data row it ends with a comma.
    ''' </summary>
    Private Const HEAD As String = "店舗,店舗名称,クラス,クラス名称,売上数量＿売上数量,売上数量＿客点数,売上数量＿構成比,売上数量＿前年対比," &
        "売上客数＿客数,売上客数＿構成比,売上客数＿前年対比,売上金額＿売上金額,売上金額＿客単価,売上金額＿点単価,売上金額＿構成比," &
        "売上金額＿値引金額,売上金額＿前年対比,粗利益＿粗利額,粗利益＿粗利率,粗利益＿構成比,粗利益＿前年対比,"

    <Fact>
    Public Sub F8WritesTheMonthlyCsv_StoreTotalsAndSharesMatchAHandCalculation()
        ' Both tables are emptied first, so only the rows below are extracted.
        ResetSales()
        ' Store 1 segment 1 traced: 37 of the 50 pieces of store 1 give 構成比 74.00, 37 against last
        ' year's 30 gives 前年対比 123.33, 9000÷12 customers gives 客単価 750 and 9000÷37 = 243.2 gives
        ' 点単価 243.
        Uri(20250605, 1, 1, 37, 9000, 100, 2500) : Kyaku(20250605, 1, 1, 12)
        Uri(20250610, 1, 2, 13, 3000, 0, 900) : Kyaku(20250610, 1, 2, 4)
        Uri(20250620, 2, 1, 20, 5000, 50, 1000) : Kyaku(20250620, 2, 1, 8)
        ' Without customers the 客点数 and 客単価 of this row come out as 0.0 and 0 rather than failing
        ' on a division by zero.
        Uri(20250620, 2, 2, 5, 1000, 0, 0)                                      'no customer count, no profit
        ' Lies outside June, so it must be left out of the 月次 extraction, as must its year-earlier
        ' counterpart below.
        Uri(20250701, 1, 1, 100, 10000) : Kyaku(20250701, 1, 1, 50)              'next month
        ' Segment 2 has no rows in 2024, so its 前年対比 columns show 0.00.
        Uri(20240605, 1, 1, 30, 8000, 0, 2000) : Kyaku(20240605, 1, 1, 10)       'a year earlier
        Uri(20240620, 2, 1, 25, 4000, 0, 800) : Kyaku(20240620, 2, 1, 10)
        Uri(20240701, 1, 1, 99, 9900)
        ' The save dialog that F8 opens is answered with this path.
        SaveAs = mstrCsv
        Dim lstAll() As String = Nothing, lstStores() As String = Nothing
        RunProgram(Sub(dlg)
                       lstAll = F8(dlg, 3, "2025/06/18")
                       dlg.chk1_2.Checked = False                               '店舗合計 off
                       ' Second press on the same open dialog; its file should equal the first
                       ' seven lines of lstAll, the two titles, the header and the four store
                       ' rows, so the 店舗合計 rows are the last two.
                       lstStores = F8(dlg, 3, "2025/06/18")
                   End Sub)

        ' 客点数 = 数量÷客数 cut to one decimal (57/20 = 2.85 → 2.8); 客単価 = 金額÷客数, 点単価 = 金額÷数量 (cut);
        ' 構成比 against the store total (客数: the 9999 segment row); 前年対比 against 2024/06.
        Assert.Equal(New String() {
            "客層別売上詳細表(MT2222)", "客層別売上詳細表(月次)(MT2222)", HEAD,
            "1,本店,1,一般,37,3.0,74.00,123.33,12,75.00,120.00,9000,750,243,75.00,100,112.50,2500,27.78,73.53,125.00,",
            "1,本店,2,会員,13,3.2,26.00,0.00,4,25.00,0.00,3000,750,230,25.00,0,0.00,900,30.00,26.47,0.00,",
            "2,駅前店,1,一般,20,2.5,80.00,80.00,8,100.00,80.00,5000,625,250,83.33,50,125.00,1000,20.00,100.00,125.00,",
            "2,駅前店,2,会員,5,0.0,20.00,0.00,0,0.00,0.00,1000,0,200,16.67,0,0.00,0,0.00,0.00,0.00,",
            ",店舗合計,1,一般,57,2.8,76.00,103.64,20,83.33,100.00,14000,700,245,77.78,150,116.67,3500,25.00,79.55,125.00,",
            ",店舗合計,2,会員,18,4.5,24.00,0.00,4,16.67,0.00,4000,1000,222,22.22,0,0.00,900,22.50,20.45,0.00,"}, lstAll)
        ' Without the 店舗合計 rows the store rows and their shares stay the same.
        Assert.Equal(lstAll.Take(7), lstStores)
    End Sub

    <Fact>
    Public Sub EachPeriodReadsItsRangeAndTheSameRangeAYearEarlier()
        ' 2025/06/18 is a Wednesday (week from Sunday 06/15), fiscal year from April, month closing at month end.
        ' A year earlier the ranges are taken around 2024/06/18 (a Tuesday: week from 06/16).
        ' Every line sells at 100 a piece, so each period's 点単価 (金額÷数量) is 100.
        ResetSales()
        ' Quantities are powers of two, so each sum names exactly the dates a period took in: 月次
        ' 1551 is 1+2+4+8+512+1024, the six June 2025 dates, and the year-earlier 479 of 年次 adds
        ' 20250331 and 20240701 to the 399 of 4半期.
        Dim data(,) As Integer = {{20250618, 1}, {20250615, 2}, {20250614, 4}, {20250601, 8}, {20250531, 16}, {20250401, 32},
                                  {20250331, 64}, {20260331, 128}, {20260401, 256}, {20250625, 512}, {20250626, 1024},
                                  {20240618, 1}, {20240616, 2}, {20240615, 4}, {20240630, 8}, {20240701, 16}, {20240331, 32},
                                  {20240625, 128}, {20240515, 256}}
        For i As Integer = 0 To data.GetUpperBound(0)
            Uri(data(i, 0), 1, 1, data(i, 1), data(i, 1) * 100)
        Next
        SaveAs = mstrCsv
        Dim lstGot As New List(Of String)
        RunProgram(Sub(dlg)
                       For intPeriod As Integer = 1 To 6
                           ' The To date only counts for 期間: 日次 with the same dates still reads 1,
                           ' not 513.
                           Dim lst() As String = F8(dlg, intPeriod, "2025/06/18", "2025/06/25")
                           ' lst(1) is the period title line and lst(3) the first data row, whose
                           ' fields 4 and 13 are 売上数量 and 点単価.
                           lstGot.Add(lst(1) & " " & lst(3).Split(","c)(4) & " " & Kosu(1, 1) & " " & lst(3).Split(","c)(13))
                       Next
                   End Sub)

        Assert.Equal(New String() {
            "客層別売上詳細表(日次)(MT2222) 1 1/1 100",
            "客層別売上詳細表(週)(MT2222) 3 3/3 100",
            "客層別売上詳細表(月次)(MT2222) 1551 1551/143 100",
            "客層別売上詳細表(4半期)(MT2222) 1599 1599/399 100",
            "客層別売上詳細表(年次)(MT2222) 1727 1727/479 100",
            "客層別売上詳細表(期間)(MT2222) 513 513/129 100"}, lstGot)
    End Sub

    <Fact>
    Public Sub CancelledSaveWritesNothing_AndARangeWithoutSalesShowsMessage15()
        ResetSales()
        Uri(20250618, 1, 1, 5, 500)
        SaveAs = Nothing
        ' lst starts as a non-Nothing array, so the Null check proves F8 returned Nothing.
        Dim lst() As String = {"x"}, strMsg As String = Nothing
        RunProgram(Sub(dlg)
                       lst = F8(dlg, 1, "2025/06/18")
                       strMsg = gobjCommDB.mstrMsg_1
                       ' The cancel message is read from mstrMsg_1 and no message box has appeared
                       ' yet; the later box comes from the date without sales.
                       Assert.Empty(Messages)
                       F8(dlg, 1, "2025/06/19")
                   End Sub)
        Assert.Null(lst)
        Assert.Equal("ファイルの書出しを中止しました。", strMsg)
        Assert.Equal(New String() {"該当するデータがありません。"}, Messages)
    End Sub

    <Fact>
    Public Sub ItemsOfTheScreenDefinitionFilterTheExtraction()
        ResetSales()
        Uri(20250618, 1, 1, 1, intBumon:=10, intItaku:=0, strHinban:="A100", intRegi:=1)
        Uri(20250618, 1, 1, 2, intBumon:=20, intItaku:=5, strHinban:="B200", intRegi:=2)
        Uri(20250618, 1, 1, 4, intBumon:=12345, intItaku:=2000000000, strHinban:="C300", intRegi:=1)
        Uri(20250618, 2, 1, 8, intBumon:=10, intItaku:=0, strHinban:="A150", intRegi:=1)
        ' 部門, 委託 (0-9999999999), 品番 with From/To; レジ with From alone.
        EditScreenDefinition(Function(x)
                                 x = Item(Item(x, "Xml部門", 2, "0001"), "Xml品番", 2, "0001")
                                 x = Item(Item(Item(Item(x, "Xml委託", 2, "0001"), "Xml委託", 13, "0000000000000"), "Xml委託", 14, "0009999999999"), "Xml委託", 15, "0000000010")
                                 Return Item(Item(x, "Xmlレジ", 2, "0001"), "Xmlレジ", 12, "000000000")
                             End Function)
        Dim lstGot As New List(Of String)
        RunProgram(Sub(dlg)
                       EnterText(dlg.txt委託To, "999999999")
                       ' Kosu(99999, 1) reads the 店舗合計 segment 1 row: 1+2+4+8 = 15; then 部門 10
                       ' leaves 1+8, and 部門 0-9999 drops the 12345 row, leaving 11.
                       F8(dlg, 1, "2025/06/18") : lstGot.Add("full " & Kosu(99999, 1))     'no filter: codes outside the ranges too
                       EnterText(dlg.txt部門From, "10") : EnterText(dlg.txt部門To, "10")
                       F8(dlg, 1, "2025/06/18") : lstGot.Add("部門 " & Kosu(99999, 1))
                       EnterText(dlg.txt部門From, "0") : EnterText(dlg.txt部門To, "9999")
                       EnterText(dlg.txt委託To, "1000000000")
                       F8(dlg, 1, "2025/06/18") : lstGot.Add("委託 " & Kosu(99999, 1))     'only exactly 999999999 means all
                       EnterText(dlg.txt委託To, "999999999")
                       EnterText(dlg.txt品番From, "A150") : EnterText(dlg.txt品番to, "B200")
                       F8(dlg, 1, "2025/06/18") : lstGot.Add("品番 " & Kosu(99999, 1))
                       EnterText(dlg.txt品番From, "") : EnterText(dlg.txt品番to, "zzzzzzzzzzzzzzz")
                       EnterText(dlg.txtレジFrom, "2")
                       F8(dlg, 1, "2025/06/18") : lstGot.Add("レジ " & Kosu(99999, 1))
                   End Sub)
        Assert.Equal(New String() {"full 15/0", "部門 9/0", "委託 11/0", "品番 10/0", "レジ 2/0"}, lstGot)
    End Sub

    <Fact>
    Public Sub StoreAndSegmentRanges_AFixedStore_AndFreeSelectionNarrowTheRows()
        ResetSales()
        Uri(20250618, 1, 1, 1, intBumon:=10)
        Uri(20250618, 1, 2, 2, intBumon:=20)
        Uri(20250618, 2, 1, 4, intBumon:=30)
        Uri(20250618, 2, 2, 8, intBumon:=20)
        Dim lstGot As New List(Of String)
        Dim subRows = Sub(strCase As String) lstGot.Add(strCase & " " & String.Join(" ", gdtbMain.Rows.Cast(Of DataRow).Select(
                                                           Function(r) r("TENPO") & "-" & r("KYKSO") & "=" & r("D_KOSU"))))
        RunProgram(Sub(dlg)
                       EnterText(dlg.txt店舗From, "2") : EnterText(dlg.txt店舗To, "2")
                       F8(dlg, 1, "2025/06/18") : subRows("店舗2")
                       EnterText(dlg.txt店舗From, "0") : EnterText(dlg.txt店舗To, "99999")
                       EnterText(dlg.txtレポートFrom, "2") : EnterText(dlg.txtレポートTo, "2")
                       F8(dlg, 1, "2025/06/18") : subRows("客層2")
                   End Sub)
        ' A store other than 99999 in the settings fixes the store (and unticks 店舗合計).
        IO.File.WriteAllText(SettingsFile, Regex.Replace(IO.File.ReadAllText(SettingsFile, ShiftJis), "<Xml処理店舗>\d*<", "<Xml処理店舗>1<"), ShiftJis)
        ' 部門 by free selection (flag 10): only 部門 20 ticked.
        EditScreenDefinition(Function(x) Item(x, "Xml部門", 2, "0010"))
        ' Restarting reads the edited settings and screen definition, which the Dispose of
        ' ProgramTest restores.
        RunProgram(Sub(dlg)
                       F8(dlg, 1, "2025/06/18") : subRows("処理店舗1")
                       For i As Integer = 0 To dlg.gFrm部門選択.mintBumon_Max - 1
                           dlg.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = (dlg.gFrm部門選択.mudtBUMON_SET(i).intCd = 20)
                       Next
                       F8(dlg, 1, "2025/06/18") : subRows("部門20")
                   End Sub)
        Assert.Equal(New String() {"店舗2 2-1=4 2-2=8 99999-1=4 99999-2=8", "客層2 1-2=2 2-2=8 99999-2=10",
                                   "処理店舗1 1-1=1 1-2=2", "部門20 1-2=2"}, lstGot)
    End Sub

End Class
