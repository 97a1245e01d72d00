' Turns split definition records into the form's item, command and report-header tables, prepares
' the condition screen's initial values and focus, and writes the result table gdtbMain out as a
' CSV file. The screen handlers receive an integer that identifies the control; the focus handler
' remembers the last one, so a repeated focus on the same control does nothing. CSV output runs in
' a fixed order: subＣＳＶ書出処理 sets the title, folder, file name and filter on the shared gobjCommDB
' and lets it open the file. On status 0 it then writes the program heading, the period title, the
' column headings and finally one line per row of gdtbMain. Each write step stops the chain at its
' first failed write and returns False, so a later part is never written after an earlier one
' failed. Progress and status messages go through the footer control CntFP.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class mFrmMT2222
    Inherits System.Windows.Forms.Form

    '項目定義変換処理
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Fields 1 to 18 are read by position and field 0 is not used, so the array needs at least
        ' 19 elements or the access throws. A numeric field that does not convert makes CInt or
        ' CLng throw. intI picks the gudt項目Data entry that is overwritten.
        With gudt項目Data(intI)

            .mstrName = strData(1) '項目名称
            .mintFlag = CInt(strData(2)) '項目種類
            .mintKey = CInt(strData(3)) 'ｷｰ
            .mintPosX = CInt(strData(4)) 'X座標
            .mintPosY = CInt(strData(5)) 'Y座標
            .mintIndex = CInt(strData(6)) 'INDEX
            .mintTabStop = CInt(strData(7)) 'TabStop
            .mintHome = CInt(strData(8)) 'HOME
            .mintOrder = CInt(strData(9))  'テーブル順番
            .mintNoteFlag = CInt(strData(10)) '注釈項目
            .mstrNoteContents = strData(11) '注釈内容
            ' Only items of kind 1 take the TO-field flag from field 12; any other kind gets 0
            ' even when field 12 holds 1.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12)) 'TO項目の有無
            Else
                .mintToTxtFlag = 0 'TO項目不使用
            End If
            ' Only the enmKoumoku.Hinn item keeps its FROM/TO initial values as text, with TO
            ' trimmed; every other item converts them with CLng, so non-numeric text there throws.
            If (intI = enmKoumoku.Hinn) Then '特別処理
                .mstrInitFrom = strData(13) 'FROM初期値
                .mstrInitTo = strData(14).Trim 'TO初期値
            Else
                .mlngInitFrom = CLng(strData(13)) 'FROM初期値
                .mlngInitTo = CLng(strData(14)) 'TO初期値
            End If
            .mintNnsMaxByte = CInt(strData(15)) '入力バイト数
            .mintCopyFlag = CInt(strData(16)) 'コピーの有無
            .mstrMemo1 = strData(17) 'メモ１
            .mstrMemo2 = strData(18) 'メモ2

        End With

    End Sub

    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intI As Integer

        ' Elements 0 to 4 fill gudtCommandData(1) to (5), one index higher. Elements past 4 are
        ' ignored, and a shorter array leaves the remaining entries as they were. Entry 0 is never
        ' written here.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0 'SNAME Get
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
                Case Else
                    '対象外
            End Select
        Next intI

    End Sub

    '帳票ヘッダー項目定義変換処理
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Fields 1 to 30 fill the thirty header names in order and field 0 is skipped, so the
        ' array needs at least 31 elements.
        With gudt帳票ヘッダー項目Data(intI)

            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)


        End With

    End Sub

#Region "押下ボタンチェック関数"

    ''' <summary>
    ''' 「確定」ボタンの押下チェック（K_Focus = True の時のみ）
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

#End Region

#Region "初期表示関数"

    ''' <summary>
    ''' 初期表示時の、初期データをセット(マスター参照関数)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_ShownGo()

        ' Loads the name master for the configured company with main code 20 into gdtbKyakusou
        ' before the header caption is shown and focus goes to the shop FROM box.
        With gobjSname
            .mintKaisya = gintIni会社
            .mintMain = 20
            .fncSNAME_DataTable_Get_NM(gdtbKyakusou)
        End With

        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

#End Region

#Region "各項目の初期表示関数"

    ''' <summary>
    ''' データセット 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Disp_New_Go()

        'FROMの日付
        With gobj日付管理
            ' Start and end are both set to gintSTART_Date, and both range routines must run
            ' before mintStart月日付 and mintEnd月日付 are read. The format mask turns an integer such
            ' as 12345678 into "1234/56/78", and each value fills both FROM/TO box pairs.
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With

        With gFrmプリント範囲

            ' With shop setting 99999, focus goes to the shop FROM box when the shop item is of
            ' kind 1. For any other kind, focus goes to the date FROM box and the free shop
            ' selection runs. Any other shop setting sends focus to txt日付From.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(enmKoumoku.tenpo).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If

        End With

    End Sub

#End Region

#Region "各テキスト入力時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub

#End Region

#Region "各テキストロストフォーカス関数"

    ''' <summary>
    ''' 入力された内容のチェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        Dim intI As Integer

        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲

            ' The cancel flag is cleared on every call, whether or not it was set, so it only
            ' covers the next lost-focus event.
            If .mblnChk_Cancel = True Then
            Else
                intI = e
            End If

            .mblnChk_Cancel = False

        End With


    End Sub

#End Region

#Region "ラジオボタン１クリック時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1 'Rbn=１ Chk=１

            Case 2
            Case 3
            Case 4

            Case 5

        End Select

    End Sub

#End Region

#Region "ラジオボタン2クリック時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1 'Rbn=2 Chk=1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

#End Region

#Region "ラジオボタン3クリック時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1 'Rbn=3 Chk=1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

#End Region

#Region "チェックボックス１クリック時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

#End Region

#Region "チェックボックス２クリック時処理関数"

    ''' <summary>
    ''' 変更後内容チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

#End Region

#Region "各フォーカスイベント時の処理を行う。"

    ''' <summary>
    ''' 特定の項目にフォーカスが来た場合の処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' mintBakGot_e holds the last focused control number, so focus that returns to the same
        ' control skips all handling below.
        If mintBakGot_e = e Then
            Exit Sub
        End If

        mintBakGot_e = e

        With gFrmプリント範囲

            Select Case e

                Case 105 '商品群From
                    ' The free season selection for control 105 runs once; after that
                    ' mblnkisetFree_Get stays True and blocks further calls.
                    If mblnkisetFree_Get = False Then
                        .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If

            End Select

        End With

    End Sub

#End Region

#Region "ＣＳＶ書出処理"

    Private Sub subＣＳＶ書出処理()

        ' Message 26 goes to the footer before the save dialog; it is only set when FncGET_MSG can
        ' fetch it.
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Full-width spaces (ChrW(12288)) and half-width spaces are removed from the header title.
        ' For example, title "売上 分析" with program ID "X" gives the file name "売上分析_X.csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "ＣＳＶ書出し"
        ' A setting of 1 starts from the last folder used, which is stored back only after a fully
        ' successful write.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        Call gobjCommDB.pfcCSV_Write_Main()

        ' Status 0 goes on to writing. Statuses 1 and 2 show messages 21 and 22, and any other
        ' status shows message 20. Message 27 and the stored folder depend on both the heading and
        ' the item writes returning True.
        Select Case gobjCommDB.mintCSV_Write_Status
            Case 0
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With

                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

    End Sub

    Private Function fncCSV_Write_Head() As Boolean

        Dim strWriteData As String

        ' The first line is the stripped title followed by the program ID in parentheses and CRLF.
        ' Title and period lines pass False to the writer, while the column headings and data
        ' lines pass True.
        strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWriteData) = True Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If


        'タイトル名書込み
        If fncCSV_Write_Title() = True Then
        Else
            Return False
        End If

        Return True

    End Function

    Private Function fncCSV_Write_Title() As Boolean

        Dim strWriteData As String

        strWriteData = ""

        ' Values 1 to 6 of gintRbnFlag2 choose the period label. Any other value leaves the line
        ' empty, and that empty string is still passed to the writer.
        Select Case gintRbnFlag2
            Case 1
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(日次)" & "(" & gstrPGMID & ")" & vbCrLf
            Case 2
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(週)" & "(" & gstrPGMID & ")" & vbCrLf
            Case 3
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(月次)" & "(" & gstrPGMID & ")" & vbCrLf
            Case 4
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(4半期)" & "(" & gstrPGMID & ")" & vbCrLf
            Case 5
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(年次)" & "(" & gstrPGMID & ")" & vbCrLf
            Case 6
                strWriteData = Replace(Replace(gHeaderTitle, ChrW(12288), ""), Chr(32), "") & "(期間)" & "(" & gstrPGMID & ")" & vbCrLf
        End Select

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWriteData) = True Then
            ' The column headings are written only after the period line succeeded, and their
            ' result becomes this function's result.
            If fncCSV_Write_Title_Sub() = True Then
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If
    End Function

    Private Function fncCSV_Write_Title_Sub() As Boolean

        Dim strWriteData As String

        ' Four key columns followed by seventeen figure columns; every heading ends with a comma,
        ' so the line ends with a trailing comma.
        strWriteData = "店舗,店舗名称,クラス,クラス名称,"
        strWriteData = strWriteData & "売上数量＿売上数量,売上数量＿客点数,売上数量＿構成比,売上数量＿前年対比,"
        strWriteData = strWriteData & "売上客数＿客数,売上客数＿構成比,売上客数＿前年対比,"
        strWriteData = strWriteData & "売上金額＿売上金額,売上金額＿客単価,売上金額＿点単価,売上金額＿構成比,"
        strWriteData = strWriteData & "売上金額＿値引金額,売上金額＿前年対比,"
        strWriteData = strWriteData & "粗利益＿粗利額,粗利益＿粗利率,粗利益＿構成比,粗利益＿前年対比,"

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWriteData) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If
    End Function

    Private Function fncCSV_Write_Item() As Boolean

        Dim intLoopIndex As Integer

        intLoopIndex = 0

        'Set Max
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        '初期値
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intLoopIndex
        ' True is preset, so an empty table returns True with only the headings written.
        fncCSV_Write_Item = True

        ' Each row's text comes from fncCSV行データ作成, which the report's detail lines use too.
        For Each mRow In gdtbMain.Rows

            ' The counter is raised before display, so the bar runs from 1 up to the row count.
            intLoopIndex = intLoopIndex + 1
            '初期値
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intLoopIndex
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            mstrData = fncCSV行データ作成(mRow)

            ' The first failed row write shows message 20 and returns False, leaving the earlier
            ' lines in the file and skipping the rest.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, mstrData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                Return False
            End If

        Next mRow

    End Function

    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        ' True is preset, so only a failed write, which shows message 20, returns False.
        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If

    End Function
#End Region



End Class
