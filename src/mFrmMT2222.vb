' Hidden, tiny launcher form that prepares the shared database and settings state, then shows
' gFrmプリント範囲 as a modal dialog and closes once that dialog returns. Load runs first: it starts the
' common object gobjCommDB, opens a connection or adopts one that is already open, and hands that
' connection to every helper object and sub-form. It then copies the initial settings into
' globals, reads the screen-definition XML, loads the system master and builds the data tables.
' Shown wires the dialog's events and shares this form's definition arrays with it. It sets up the
' header and function keys, applies the command-line choice and opens the dialog. FormClosed
' writes settings back, ends the common object, closes the connection only if Load opened it, and
' sets the globals to Nothing.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form
#Region "クラス内で使用するメンバー"
#Region "画面定義用変数定義"

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen. FormClosed closes
    ''' mcnnMate only in that case, so a connection that was already open when Load ran is left
    ''' open.
    ''' </summary>
    Dim mblnDBOpen As Boolean

    '//==========================================
    '//①既存XML画面定義ファイル読込パス
    '//XML画面定義ファイル格納フォルダまで設定する
    Private mstr画面定義_File As String = "\INI\MT2222_客層売上詳細表.xml"
    '//==========================================

    Private mstrXml画面定義_File As String                              '画面定義格納XMLファイル
    ''' <summary>
    ''' The screen-definition XML is decoded with this encoding when subXml_画面定義_Read opens its
    ''' StreamReader.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = _
    System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Filled by deserializing the screen-definition file. Shown reads Xmlプリンター from it, so the
    ''' read in Load must come first.
    ''' </summary>
    Public mXml画面定義 As XmlData
    '//==========================================================================
#End Region

    ''' <summary>
    ''' Built once for the XmlData type and used by the single Deserialize call in subXml_画面定義_Read.
    ''' </summary>
    Private serializer As New _
        System.Xml.Serialization.XmlSerializer( _
        GetType(XmlData))


    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

#End Region

    Private mTxtBox As NnsTextBox.NnsTextBox                            'フォーカスのあるコントロール
    Private mintTag As Integer
    Private mstrCommand As String                                       'コマンドライン
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    Private mRow As DataRow
    Private mstrData As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'mFrmMT2222
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmMT2222"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' The operator number is written as five digits (7 becomes "00007") and the level as one
    ''' digit. These values and the last CSV write path are set before psb共通終了 runs, so it sees the
    ''' current ones.
    ''' </summary>
    Private Sub mFrmMT2222_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' The globals are cleared only after the connection is closed, because that close still
        ' goes through gobjCommDB.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gobjEigyo = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
    Private Sub mFrmMT2222_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Me.ProductVersion comes from the assembly's version attributes, so the displayed version
        ' follows the build.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath
        ' The path must be set before pfc共通開始, which runs next. An End after a failed start stops
        ' the process at once, so FormClosed and its write-back never run.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        '//======================================
        '// 2018/07/22 データベース接続できない問題対応
        '//======================================
        If mcnnMate.State = ConnectionState.Closed Then

            ' When the shared mcnnMate is closed, the common object opens its own connection and
            ' this form adopts it. Otherwise the already-open connection is given to gobjCommDB
            ' and mblnDBOpen stays False.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定
        gobjSname.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate         'データベースコネクションの設定

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate  'Frmプリント範囲.MFrm

        gobjTenpo.mobjcommDB = gobjCommDB                '//2018/01/24　まだデータベースに接続していない
        gobjBumon.mobjcommDB = gobjCommDB                'NGだったのを修正
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjEigyo.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB          'Frmプリント範囲.MFrm

        ' The start date and time taken here are replaced further down in Load by values from the
        ' local clock.
        gobjCommDB.pfcGetSysdate                         '現在日付時刻を取得する
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' CInt on these settings strings throws for a non-numeric value, and Load does not catch
        ' it.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        '  START 2019/01/23

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)

        '       END 2019/01/23

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH    '2018/05/28
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH        '2018/05/28
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH        '2018/05/28
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                  '2018/05/28

        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        ' CBool accepts "True" or "False" or a numeric string, where zero means False.
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)

        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)

        '// 2018/12/04 ADD START
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        '// 2018/12/04 ADD END

        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)        'MTMF709

        ' Command() returns the arguments after the program name as one string.
        mstrCommand = Command()                                           'コマンドライン変数設定

        ' This must run before the system master and Shown code, which read gudt項目Data and
        ' mXml画面定義. It fills them from the file or the defaults, or ends the program when the
        ' file can't be read.
        Call subXml_画面定義_Read()


        '//===========================================
        'システムマスターを取得
        Call gobjSystm.subシステム_Clear_All()
        ' The system master is cleared and the company code is put in element 0 before fetching.
        ' The period start and closing day are then read back from that same element.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME 'システムマスターから期首を取得
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME   'システムマスターと締日を取得

        ' The date manager needs the week start, period start and closing day before any period is
        ' worked out.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首             'システムマスターから期首を取得
        gobj日付管理.mint締日 = gint締日             'システムマスターと締日を取得
        '//===========================================

        gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))         '起動日付設定
        ' The time is packed as HHmmss digits into an Integer, so 09:05:07 becomes "090507" and
        ' then 90507, losing the leading zero.
        gintSTART_Time = CInt(Format(Now, "HHmmss"))           '起動時間設定


        '-------------------------------------------------------------------------------
        '   データテーブルの設定をする
        '-------------------------------------------------------------------------------
        Call subMainDataTable_Set()
        Call subKyakuDataTable_Set()
        Call subTenpoTotalDataTable_Set()
        Call subKyakusouDataTable_Set()


    End Sub
    ''' <summary>
    ''' All user-facing work happens here rather than in Load, so it runs only after Load has
    ''' finished building the shared state.
    ''' </summary>
    Private Sub mFrmMT2222_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim intCnt As Integer

        With gFrmプリント範囲
            ' These handlers are attached when the dialog is first shown. Shown fires once per
            ' form, so they are not attached twice.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' The ReDim is followed at once by an assignment of this form's array, so the dialog's
            ' field ends up referring to the same array object. Later changes made through either
            ' reference, such as the checkbox flags set below, are visible to both.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            gHeaderTitle = gudt項目Data(enmKoumoku.Title).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            ' ''ヘッダーの設定
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName        '商品名設定
            .CntHP.mcntHP_NAME(2) = gstrVER         'バージョン設定
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" shows no padding, so 7 displays as "7" and 0 as "0". Slot 8 is later
            ' reformatted with "00000".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' The printer name goes into header slot 11 only when the definition holds a non-blank
            ' name.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ''//Fキーの設定
            .CntFP.mcntFP_Init()

            ' Each index is one function-key slot holding an enabled flag, a label, a caption and
            ' two colours. Slots 13 and 17 reuse the labels F1 and F5 with a trailing space.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red
            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = System.Drawing.Color.White
            .CntFP.mcntFPcolFColor(12) = System.Drawing.Color.Black
            '---- 2014/12/11 ADD START
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black
            '---- 2014/12/11 ADD END

            '// 2018/12/04 ADD START
            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black
            '// 2018/12/04 ADD END

            For intCnt = 1 To 24
                ' Copies the enabled flags for slots 1 through 24 into Fkey, so both arrays must
                ' accept index 24.
                .Fkey(intCnt) = .CntFP.mcntFPintF_FUNC(intCnt)
            Next intCnt
            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")


            .CntHP.mcntHP_Disp()
            ' These assignments override the flags copied above. F3 and slots 13 and 17 become
            ' enabled although their FUNC flags were False, F12 stays disabled, and
            ' subFkey_Function then applies the result.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            '// 2018/12/04 ADD START
            .Fkey(17) = True
            '// 2018/12/04 ADD END
            .subFkey_Function()

            ' Runs after the definition arrays are shared, so the radio choice it sets is what the
            ' dialog shows.
            Call subCommand_処理()                            'ユーザー検索区分が設定されていた場合

            '-----------------------------------
            If gintIni処理店舗 = 99999 Then
                ' A processing store of 99999 ticks both options of checkbox item 1; any other
                ' store ticks only the first.
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If
            '-----------------------------------

            .ShowDialog()
            ' ShowDialog blocks until the dialog closes. This Close then raises FormClosed, which
            ' ends the common object and releases the globals.
            Me.Close()

        End With
    End Sub

    ''' <summary>
    ''' Select Case 1 runs the single Case only when radio item 2's mintFlag equals 1. The first
    ''' command argument then picks the radio option. Blank, non-numeric or 0 gives option 6, and 1
    ''' to 6 pick that option. Any other number gives 6, so "3" ticks option 3 while "12" or "-1"
    ''' tick option 6. Only a True flag is set, and the other options are left as they were.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            Select Case 1
                Case .gudtラジオボックス項目Data(2).mintFlag
                    ' A VB string comparison treats an empty string as equal to vbNullString, so
                    ' an argument of "" also takes this branch.
                    If gudtCommandData(1).mstrConnand = vbNullString Then
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        Exit Sub
                    End If
                    If Not IsNumeric(gudtCommandData(1).mstrConnand) Then
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        Exit Sub
                    End If
                    If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                        .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        Exit Sub
                    End If
                    ' CInt rounds half to even, so "2.5" picks option 2 and "3.5" picks option 4.
                    ' A numeric string beyond the Integer range throws OverflowException here.
                    Select Case CInt(gudtCommandData(1).mstrConnand)

                        Case 1
                            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                    End Select
            End Select
        End With

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The file path is the startup folder plus the relative definition path. A successfully
    ''' deserialized file goes straight into subXml_to_項目Data.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        Dim sr As System.IO.StreamReader

        If System.IO.File.Exists(mstrXml画面定義_File) Then
            sr = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                Me.mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                sr.Close()
                Call subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' The program ends whether or not message 90/90 is found; the message box
                    ' appears only when the lookup succeeds.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Reached for any exception, including one from subXml_to_項目Data after the reader
                ' was already closed. Closing a StreamReader a second time is harmless.
                sr.Close()
                Me.Close()
                End
            End Try
        Else
            ' Without the file, subXML_NoFile runs first and the same conversion to item data
            ' follows, so the later code finds item data on both paths.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub
End Class
