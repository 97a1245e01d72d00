Option Strict Off
Option Explicit On

''' <summary>
''' MT2222 客層別売上詳細表 の共通変数・共通関数
''' </summary>
Public Module ModMT2222_Main

#Region "共通オブジェクト"
    ''' <summary>
    ''' These globals stay Nothing until subObject_Create runs in Main, so nothing may use them
    ''' before that.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public gobjTenpo As clsTenpo.mclsTenpo
    Public gobjBumon As clsBumon.mclsBumon
    Public gobjTanto As clsTanto.mclsTanto
    Public gobjSystm As clsSystm.mclsSystm
    Public gobjSname As clsSNAME.mclsSNAME
    Public gobjEigyo As clsEigyo.mclsEigyo
    Public gFrmMs_Get As FrmMs_Get.mFrmMs_Get
    Public gFrm集計明細 As Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As Frmプリント範囲.mFrmプリント範囲
    Public gobj日付管理 As CLS共通処理.cls共通処理

    ''' <summary>
    ''' Created in subObject_Create without a connection string.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection                          'データベースコネクション
#End Region

#Region "プログラム定数"
    ''' <summary>
    ''' Also appended to the PDF file name in subPDFFile_Out.
    ''' </summary>
    Public Const gstrPGMID As String = "MT2222"
    Public gstrName As String                                           '商品名
    Public gstrVER As String                                            'バージョン
    Public gstrAPL_PATH As String                                       '起動フォルダ
    Public gHeaderTitle As String                                       '帳票タイトル
    ''' <summary>
    ''' The printer dialog preselects this name and replaces it after it writes a new choice to the
    ''' definition file.
    ''' </summary>
    Public gstrPrinterNm As String                                      'プリンター名

    ''' <summary>
    ''' Background (B) and foreground (F) color pairs, one pair each for display, direct print, PDF
    ''' and CSV.
    ''' </summary>
    Public gcolB表示 As System.Drawing.Color = System.Drawing.Color.LightGreen
    Public gcolF表示 As System.Drawing.Color = System.Drawing.Color.Black
    Public gcolB即印字 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Public gcolF即印字 As System.Drawing.Color = System.Drawing.Color.Black
    Public gcolBＰＤＦ As System.Drawing.Color = System.Drawing.Color.Khaki
    Public gcolFＰＤＦ As System.Drawing.Color = System.Drawing.Color.Black
    Public gcolBＣＳＶ As System.Drawing.Color = System.Drawing.Color.Plum
    Public gcolFＣＳＶ As System.Drawing.Color = System.Drawing.Color.Black
#End Region

#Region "初期設定ファイルの値"
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
#End Region

#Region "集計用データ"
    ''' <summary>
    ''' Only value 6 makes the data fetch read the To date. Values 1 to 5 derive the range from the
    ''' From date alone.
    ''' </summary>
    Public gintRbnFlag2 As Integer                                      '期間指定(1:日次～6:期間指定)
    Public gintPrintType As Integer                                     '1:プレビュー 2:印刷 3:ＰＤＦ
    ''' <summary>
    ''' When both flags are on, each row is counted under its own store and under store key 99999.
    ''' </summary>
    Public gblnItemTenpo As Boolean                                     '個別店舗
    Public gblnAllTenpo As Boolean                                      '店舗合計

    ''' <summary>
    ''' 明細１行分の集計値
    ''' </summary>
    Public Structure ItemData
        ''' <summary>
        ''' gItemData is one shared scratch record. Callers load it, then the insert and update
        ''' routines add its amounts, so it must hold the current row's values before each call.
        ''' </summary>
        Public intTenpo As Integer
        Public intKykso As Integer
        Public decKosu As Decimal
        Public decUrkei As Decimal
        Public decNebiki As Decimal
        Public decArari As Decimal
        Public decKyaku As Decimal
    End Structure
    Public gItemData As ItemData

    ''' <summary>
    ''' Fncデータ取得実行 replaces this with a sorted copy, so a reference taken earlier points to the old,
    ''' emptied table.
    ''' </summary>
    Public gdtbMain As DataTable                                        '店舗×客層の売上
    ''' <summary>
    ''' Segment key 9999 holds a store's total over all segments.
    ''' </summary>
    Public gdtbkyaku As DataTable                                       '店舗×客層の客数
    Public gdtbTenpoTotal As DataTable                                  '店舗計
    ''' <summary>
    ''' Its key CD is Int64, which is why gFnc客層名称取得 converts the code with CLng.
    ''' </summary>
    Public gdtbKyakusou As DataTable                                    '客層名称
#End Region

#Region "画面定義"
    ''' <summary>
    ''' Upper bound 23 gives 24 slots, matching enmKoumoku values Title = 0 through ymd4 = 23.
    ''' </summary>
    Public gudt項目Data(23) As Frmプリント範囲.項目Data
    Public gudtCommandData(5) As Frmプリント範囲.CommandData
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.ボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As Frmプリント範囲.帳票ヘッダー項目Data

    ''' <summary>
    ''' 画面定義の項目番号(subXml_to_項目Data の順)
    ''' </summary>
    Public Enum enmKoumoku
        ''' <summary>
        ''' Each value indexes gudt項目Data. In Fncデータ取得実行, a Title mintFlag of 1 loads the master for
        ''' reports 0 to 9999, and 2 uses the entered report range.
        ''' </summary>
        Title = 0
        tenpo
        ym
        ymd
        Bcls
        Scls
        Bumo
        Sire
        Meka
        Shin
        Tokui
        Tant
        Clss
        Take
        rep
        reg
        Hinn
        Coler
        Sizei
        Seasn
        ymd1
        ymd2
        ymd3
        ymd4
    End Enum

    ''' <summary>
    ''' ファンクションキー番号(Shift+F1～F12 は 13～24)
    ''' </summary>
    Public Enum Ｆ
        終了 = 1
        開始 = 5
        印刷 = 6
        ＰＤＦ = 7
        ＣＳＶ = 8
        設定 = 17
    End Enum
#End Region

#Region "開始処理"
    ''' <summary>
    ''' 共通オブジェクトを作成して画面を開く
    ''' </summary>
    Public Sub Main()
        ' Visual styles must be enabled before any control is created, and subObject_Create
        ' already creates forms.
        Application.EnableVisualStyles()
        ' The main form uses these globals, so they are created before Application.Run.
        Call subObject_Create()
        Application.Run(New mFrmMT2222)
    End Sub

    ''' <summary>
    ''' 共通オブジェクト・データテーブルを作成する
    ''' </summary>
    Public Sub subObject_Create()
        gstrName = Application.ProductName
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjTenpo = New clsTenpo.mclsTenpo
        gobjBumon = New clsBumon.mclsBumon
        gobjTanto = New clsTanto.mclsTanto
        gobjSystm = New clsSystm.mclsSystm
        gobjSname = New clsSNAME.mclsSNAME
        gobjEigyo = New clsEigyo.mclsEigyo
        gFrmMs_Get = New FrmMs_Get.mFrmMs_Get
        gFrm集計明細 = New Frm集計明細.mFrm集計明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gobj日付管理 = New CLS共通処理.cls共通処理
        mcnnMate = New Npgsql.NpgsqlConnection
        ' The tables start with no columns. The column set routines add them and throw on columns
        ' that already exist, so each instance can be set up once.
        gdtbMain = New DataTable
        gdtbkyaku = New DataTable
        gdtbTenpoTotal = New DataTable
        gdtbKyakusou = New DataTable
    End Sub
#End Region

#Region "名称取得"
    ''' <summary>
    ''' 店舗名称を取得する。店舗マスターになければ ""
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        ' gintIni会社 must already be loaded, because the lookup is made under that company.
        Return gobjTenpo.Fnc店舗名称取得(gintIni会社, intTenpo)
    End Function

    ''' <summary>
    ''' 客層名称を取得する。客層がなければ ""
    ''' </summary>
    Public Function gFnc客層名称取得(ByVal intKykso As Integer) As String
        ' Rows.Find throws if the table has no primary key, so subKyakusouDataTable_Set must run
        ' first. CLng matches the Int64 CD key.
        Dim row As DataRow = gdtbKyakusou.Rows.Find(CLng(intKykso))
        If row Is Nothing Then
            Return ""
        End If
        ' ToString turns a DBNull name into "".
        Return row("NM").ToString
    End Function
#End Region

End Module
