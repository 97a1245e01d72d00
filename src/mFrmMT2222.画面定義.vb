' Supplies the screen and report definition for this form as comma-separated strings held in
' mXml画面定義. subXML_NoFile fills those strings with defaults and serializes the object to the
' definition file. subXml_to_項目Data splits each string on commas and passes the pieces to
' converters. They fill gudt項目Data by enmKoumoku slot, the check box and radio group arrays, and
' the report headers; it also copies the printer name and the command string. Element 0 of every
' string is a Dummy placeholder, so real fields start at index 1, and mXml画面定義 must be filled
' before subXml_to_項目Data reads it.
Option Strict Off
Option Explicit On 

Imports jp.co.calbetor.common
Imports jp.co.calbetor.common.dataaccess
Imports jp.co.calbetor.common.report
Imports jp.co.calbetor.common.dataprovider
Imports System.Text


Imports jp.co.calbetor.com.appcommon
Imports jp.co.calbetor.com.report

Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

    '***************************************************
    '* ﾌﾟﾛｸﾞﾗﾑ定数
    '***************************************************

#Region "XML画面定義ファイル出力"
    ''' <summary>
    ''' XML画面定義ファイル出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subXML_NoFile()
        'メモリ上にデフォルト設定する
        mXml画面定義.Xml名称 = _
            "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' Each item string below lines up field by field with the Xml名称 row: Dummy, Name, Flag,
        ' Key, PosX, PosY, Inde, Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom,
        ' InitTo, NnsMaxByte, CopyFlag, Memo1, Meno2. The trailing comma leaves one empty last
        ' element after Split. In the title row only Home (0999) and Memo1, the report title,
        ' carry values.
        mXml画面定義.Xmlタイトル = _
            "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,客 層 別 売 上 詳 細 表                                    　   ,                  ," 'ﾕｰｻﾞｰの名称設定用
        ' Read against Xml名称, the store row has Flag 0001, Key 003, position 270,124, InitFrom 0,
        ' InitTo 99999 and NnsMaxByte 5. That fits a five-digit code. The numbers are still
        ' zero-padded text at this point.
        mXml画面定義.Xml店舗 = _
            "Dummy,店舗コード*:   ,0001,003,0270,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = _
            "Dummy,基準年月*:     ,0001,000,0270,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = _
            "Dummy,基準日付*:     ,0001,001,0270,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = _
            "Dummy,大分類*:     ,0000,004,0220,0265,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = _
            "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = _
            "Dummy,部門*:      　 ,0000,006,0220,0315,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = _
            "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = _
            "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = _
            "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = _
            "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000006,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = _
            "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = _
            "Dummy,クラス*:   　,0000,009,0270,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Despite the field name Xml委託, this row is the rank setting. Its InitFrom 70 and InitTo
        ' 90 with NnsMaxByte 2 differ from the 0-based code ranges of the other rows, and it is
        ' applied to enmKoumoku.Take below.
        mXml画面定義.Xml委託 = _
            "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        ' Xmlレポート holds the customer-segment (客層) item, and it is applied to enmKoumoku.rep rather
        ' than to any report setting.
        mXml画面定義.Xmlレポート = _
            "Dummy,客層 :     ,0001,015,0270,0256,0004,0001,0999,00001,0000,客層　　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,客層を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = _
            "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' 品番 is the only row whose InitFrom is blank and whose InitTo is letters rather than
        ' digits, with NnsMaxByte 15.
        mXml画面定義.Xml品番 = _
        "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        ' 品番, カラー, サイズ and シーズン all carry Key 021. They differ in Home (0030, 1308, 1306, 1303),
        ' position and NnsMaxByte.
        mXml画面定義.Xmlカラー = _
        "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = _
            "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = _
            "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        ' The four 年月日 rows share Key 001 and NnsMaxByte 8. They differ in label, PosY, Tabs and
        ' Order, and are applied in order to ymd1 through ymd4.
        mXml画面定義.Xml年月日 = _
            "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = _
            "Dummy,売上期間*: ,0000,001,0220,0265,0000,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = _
            "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = _
            "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Check box and radio rows use another layout: Dummy, initial flag, group caption, X, Y,
        ' width, height, then eight groups of enable flag, X, Y and caption. So チェック1 enables 個別店舗
        ' at 152,24 and 店舗合計 at 388,24, and its flags 0 leave box3 to box8 disabled.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,270,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' The radio rows begin with a full-width space before Dummy, which only touches index 0,
        ' and the converter never reads it. ラジオ1 and ラジオ3 enable all eight buttons.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        ' ラジオ2 enables its six period choices and sets 0 for box7 and box8.
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        ' Split keeps empty elements between consecutive commas, so blank header captions still
        ' hold their column positions in rows A to D.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,売上数量  ,売上客数,売上金額,粗利益,予算,部門,売上数量,客点数,客数,売上金額,客単価,点単価,粗利額,粗利率,売上予算対比,部門名称,構成比,前年比,構成比,前年比,構成比,値引金額,前年比,構成比,前年比,粗利予算対比,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,          ,売上数量,客点数  ,客数    ,      　,売上金額,客単価  ,点単価  ,粗利額  ,粗利率  ,売上予算対比,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,客層      ,前年対比,構成比　,前年対比,構成比　,前年対比,        ,構成比　,前年対比,構成比　,粗利予算対比,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' The printer name is stored as given here and copied unchanged into gstrPrinterNm by
        ' subXml_to_項目Data.
        mXml画面定義.Xmlプリンター = ""

        'ファイルに出力する
        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' serializer writes the whole mXml画面定義 object, every field set above, to the file opened
        ' with append False. Any existing definition file is therefore replaced, in the Shift_JIS
        ' encoding.
        serializer.Serialize(sw, mXml画面定義)
        ' Closing the writer flushes its buffer. Without it the file could be left incomplete.
        sw.Close()

    End Sub
#End Region

    ''' <summary>
    ''' XML記述されたDefinitionファイルの内容を項目Dataに変換する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subXml_to_項目Data()
        ' strName is reassigned by every Split, so each converter gets a fresh array whose element
        ' 0 is the Dummy placeholder.
        Dim strName() As String

        'デバッグ用
        gudt項目Data(enmKoumoku.Title).mintHome = 14

        'Titleの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlタイトル, ",")
        ' Each row is paired here with its enmKoumoku slot. This pairing, not the field name,
        ' decides which screen item a row configures, so a new item needs both a field and a call
        ' here.
        Call sub各項目定義変換処理(strName, enmKoumoku.Title)

        '店舗の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.tenpo)

        '年月の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.ym)

        '日付の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.ymd)

        '大分類の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Bcls)

        '分類の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Scls)

        '部門の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Bumo)

        '仕入先の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Sire)

        'メーカーの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Meka)

        '商品の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Shin)

        '得意先の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Tokui)

        '担当者の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Tant)

        'クラスの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Clss)

        'ランク設定の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Take)

        '客層の項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.rep)

        'レジ番号の項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.reg)

        '品番の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Hinn)

        'カラーの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Coler)

        'サイズの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Sizei)

        '季節の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.Seasn)

        '年月日の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml年月日, ",")
        ' The four date rows go to ymd1 to ymd4, separate from the ymd slot that already received
        ' 日付.
        Call sub各項目定義変換処理(strName, enmKoumoku.ymd1)

        '年月日２の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.ymd2)

        '年月日３の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.ymd3)

        '年月日４の項目定義をデータに反映
        strName = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strName, enmKoumoku.ymd4)

        'チェックボックスの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check box groups are written at indices 1 and 2, so gudtチェックボックス項目Data must extend at
        ' least to index 2.
        Call subチェックボックス定義変換処理(strName, 1)
        strName = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strName, 2)

        'ラジオボックスの項目定義をデータに反映
        strName = Split(mXml画面定義.Xmlラジオ1, ",")
        ' Radio groups fill indices 1 to 3 of gudtラジオボックス項目Data. Element 0 is not written here.
        Call subラジオボックス定義変換処理(strName, 1)
        strName = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strName, 2)
        strName = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strName, 3)

        strName = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header rows A to D become header numbers 1 to 4 in that order.
        Call sub帳票ヘッダー項目定義変換処理(strName, 1)
        strName = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strName, 2)
        strName = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strName, 3)
        strName = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strName, 4)

        'プリンター名を取得
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'commandｽﾄﾘﾝｸﾞを配列に格納
        strName = Split(mstrCommand, ",")
        ' mstrCommand does not come from mXml画面定義, but it is split on commas the same way. Its
        ' elements are passed unchanged to subＣｏｍｍａｎｄ項目定義変換処理.
        Call subＣｏｍｍａｎｄ項目定義変換処理(strName)

    End Sub

    ''' <summary>
    ''' 項目ごとの定義済データをデータ内容に変換する(項目)
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="intI">定義Indexを指定する</param>
    ''' <remarks></remarks>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Fields are read by fixed index: 1 flag, 2 caption, 3 to 6 box position and size. Box n
        ' then has its enable flag at 7 + 4*(n-1), followed by X, Y and caption. For box 3 that
        ' gives 15, 16, 17 and 18. An array shorter than 39 elements throws
        ' IndexOutOfRangeException, as does an intI outside the array.
        With gudtチェックボックス項目Data(intI)

            '定義体コードを項目データに転換
            .mintFlag = CInt(strData(1))                        '初期表示レベル
            ' The group caption is kept untrimmed, unlike the per-box captions below, so padding
            ' such as the full-width spaces after 縦軸項目 stays in it.
            .mstrGbxNm = strData(2)                             'グループ名称
            ' CInt parses zero-padded text, so "062" becomes 62. An empty or non-numeric element
            ' throws InvalidCastException.
            .mintLocationX = CInt(strData(3))                   '項目の位置降順のx座標
            .mintLocationY = CInt(strData(4))                   '項目の位置降順のy座標
            .mintSizeWidth = CInt(strData(5))                   '項目Boxの幅
            .mintSizeHeight = CInt(strData(6))                  '項目Boxの高さ
            ' CBool accepts numeric text, so "1" yields True and "0" yields False. Text that is
            ' neither numeric nor True/False throws.
            .mblnchkNm1Flag = CBool(strData(7))                 'チェックボックス1有効有無
            .mintchkNm1_X = CInt(strData(8))                    'チェックボックス1の項目の位置降順のx座標
            .mintchkNm1_Y = CInt(strData(9))                    'チェックボックス1の項目の位置降順のy座標
            ' Trim strips padding, so "box3    " becomes "box3". String.Trim also removes
            ' full-width spaces.
            .mstrchkNm1 = strData(10).Trim()                    'チェックボックス1の名称
            .mblnchkNm2Flag = CBool(strData(11))                'チェックボックス2有効有無
            .mintchkNm2_X = CInt(strData(12))                   'チェックボックス2の項目の位置降順のx座標
            .mintchkNm2_Y = CInt(strData(13))                   'チェックボックス2の項目の位置降順のy座標
            .mstrchkNm2 = strData(14).Trim()                    'チェックボックス2の名称
            .mblnchkNm3Flag = CBool(strData(15))                'チェックボックス3有効有無
            .mintchkNm3_X = CInt(strData(16))                   'チェックボックス3の項目の位置降順のx座標
            .mintchkNm3_Y = CInt(strData(17))                   'チェックボックス3の項目の位置降順のy座標
            .mstrchkNm3 = strData(18).Trim()                    'チェックボックス3の名称
            .mblnchkNm4Flag = CBool(strData(19))                'チェックボックス4有効有無
            .mintchkNm4_X = CInt(strData(20))                   'チェックボックス4の項目の位置降順のx座標
            .mintchkNm4_Y = CInt(strData(21))                   'チェックボックス4の項目の位置降順のy座標
            .mstrchkNm4 = strData(22).Trim()                    'チェックボックス4の名称
            .mblnchkNm5Flag = CBool(strData(23))                'チェックボックス5有効有無
            .mintchkNm5_X = CInt(strData(24))                   'チェックボックス5の項目の位置降順のx座標
            .mintchkNm5_Y = CInt(strData(25))                   'チェックボックス5の項目の位置降順のy座標
            .mstrchkNm5 = strData(26).Trim()                    'チェックボックス5の名称
            .mblnchkNm6Flag = CBool(strData(27))                'チェックボックス6有効有無
            .mintchkNm6_X = CInt(strData(28))                   'チェックボックス6の項目の位置降順のx座標
            .mintchkNm6_Y = CInt(strData(29))                   'チェックボックス6の項目の位置降順のy座標
            .mstrchkNm6 = strData(30).Trim()                    'チェックボックス6の名称
            .mblnchkNm7Flag = CBool(strData(31))                'チェックボックス7有効有無
            .mintchkNm7_X = CInt(strData(32))                   'チェックボックス7の項目の位置降順のx座標
            .mintchkNm7_Y = CInt(strData(33))                   'チェックボックス7の項目の位置降順のy座標
            .mstrchkNm7 = strData(34).Trim()                    'チェックボックス7の名称
            .mblnchkNm8Flag = CBool(strData(35))                'チェックボックス8有効有無
            .mintchkNm8_X = CInt(strData(36))                   'チェックボックス8の項目の位置降順のx座標
            .mintchkNm8_Y = CInt(strData(37))                   'チェックボックス8の項目の位置降順のy座標
            ' Index 38 is the last element read. The empty element after the trailing comma is
            ' ignored.
            .mstrchkNm8 = strData(38).Trim()                     'チェックボックス8の名称

        End With

    End Sub

    ''' <summary>
    ''' 項目ごとの定義済データをデータ内容に変換する(項目)
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="intI">定義Indexを指定する</param>
    ''' <remarks></remarks>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' The index layout and failure cases are the same as in the check box converter. Radio
        ' buttons reuse the chkNm field names of the structure.
        With gudtラジオボックス項目Data(intI)

            '定義体コードを項目データに転換
            .mintFlag = CInt(strData(1))                        '初期表示レベル
            .mstrGbxNm = strData(2)                             'グループ名称
            .mintLocationX = CInt(strData(3))                   '項目の位置降順のx座標
            .mintLocationY = CInt(strData(4))                   '項目の位置降順のy座標
            .mintSizeWidth = CInt(strData(5))                   '項目Boxの幅
            .mintSizeHeight = CInt(strData(6))                  '項目Boxの高さ
            ' In ラジオ2 the flags at indices 31 and 35 are 0, so buttons 7 and 8 come out disabled.
            .mblnchkNm1Flag = CBool(strData(7))                 'ラジオボタン1有効有無
            .mintchkNm1_X = CInt(strData(8))                    'ラジオボタン1の項目の位置降順のx座標
            .mintchkNm1_Y = CInt(strData(9))                    'ラジオボタン1の項目の位置降順のy座標
            .mstrchkNm1 = strData(10).Trim()                    'ラジオボタン1の名称
            .mblnchkNm2Flag = CBool(strData(11))                'ラジオボタン2有効有無
            .mintchkNm2_X = CInt(strData(12))                   'ラジオボタン2の項目の位置降順のx座標
            .mintchkNm2_Y = CInt(strData(13))                   'ラジオボタン2の項目の位置降順のy座標
            .mstrchkNm2 = strData(14).Trim()                    'ラジオボタン2の名称
            .mblnchkNm3Flag = CBool(strData(15))                'ラジオボタン3有効有無
            .mintchkNm3_X = CInt(strData(16))                   'ラジオボタン3の項目の位置降順のx座標
            .mintchkNm3_Y = CInt(strData(17))                   'ラジオボタン3の項目の位置降順のy座標
            .mstrchkNm3 = strData(18).Trim()                    'ラジオボタン3の名称
            .mblnchkNm4Flag = CBool(strData(19))                'ラジオボタン4有効有無
            .mintchkNm4_X = CInt(strData(20))                   'ラジオボタン4の項目の位置降順のx座標
            .mintchkNm4_Y = CInt(strData(21))                   'ラジオボタン4の項目の位置降順のy座標
            .mstrchkNm4 = strData(22).Trim()                    'ラジオボタン4の名称
            .mblnchkNm5Flag = CBool(strData(23))                'ラジオボタン5有効有無
            .mintchkNm5_X = CInt(strData(24))                   'ラジオボタン5の項目の位置降順のx座標
            .mintchkNm5_Y = CInt(strData(25))                   'ラジオボタン5の項目の位置降順のy座標
            .mstrchkNm5 = strData(26).Trim()                    'ラジオボタン5の名称
            .mblnchkNm6Flag = CBool(strData(27))                'ラジオボタン6有効有無
            .mintchkNm6_X = CInt(strData(28))                   'ラジオボタン6の項目の位置降順のx座標
            .mintchkNm6_Y = CInt(strData(29))                   'ラジオボタン6の項目の位置降順のy座標
            .mstrchkNm6 = strData(30).Trim()                    'ラジオボタン6の名称
            .mblnchkNm7Flag = CBool(strData(31))                'ラジオボタン7有効有無
            .mintchkNm7_X = CInt(strData(32))                   'ラジオボタン7の項目の位置降順のx座標
            .mintchkNm7_Y = CInt(strData(33))                   'ラジオボタン7の項目の位置降順のy座標
            .mstrchkNm7 = strData(34).Trim()                    'ラジオボタン7の名称
            .mblnchkNm8Flag = CBool(strData(35))                'ラジオボタン8有効有無
            .mintchkNm8_X = CInt(strData(36))                   'ラジオボタン8の項目の位置降順のx座標
            .mintchkNm8_Y = CInt(strData(37))                   'ラジオボタン8の項目の位置降順のy座標
            ' No field of the structure depends on the number of enabled buttons. Disabled buttons
            ' still get their position and caption from indices up to 38.
            .mstrchkNm8 = strData(38).Trim()                     'ラジオボタン8の名称

        End With

    End Sub

End Class
