'//=====================================================================================
'// Stand-in for the suite's shared print-range (condition) dialog, Frmプリント範囲:
'// lays out the items, check and radio groups the program hands it, raises its events,
'// checks each box on leaving and carries out the function keys.
'//=====================================================================================
Imports Npgsql

Namespace Frmプリント範囲

    ''' <summary>
    ''' 条件入力画面（プリント範囲）
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits System.Windows.Forms.Form

#Region "イベント"
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

#Region "メンバー"
        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mstr画面定義_File As String
        Public glngIni担当者 As Long
        Public mblnChk_Cancel As Boolean                        '次のロストフォーカスでチェックしない
        Public mblnERR_On As Boolean                            '入力エラーあり

        Public gudt項目Data() As 項目Data
        Public gudtCommandData() As CommandData
        Public gudtチェックボックス項目Data() As ボックス項目Data
        Public gudtラジオボックス項目Data() As ボックス項目Data

        Public Fkey(24) As Boolean
        Public CntHP As New cntHP
        Public CntFP As New cntFP

        Public txt店舗From As New NnsTextBox.NnsTextBox
        Public txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox
        Public txt年月To As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox
        Public txt日付To As New NnsTextBox.NnsTextBox
        Public txt大分類From As New NnsTextBox.NnsTextBox
        Public txt大分類To As New NnsTextBox.NnsTextBox
        Public txt分類From As New NnsTextBox.NnsTextBox
        Public txt分類To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox
        Public txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox
        Public txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox
        Public txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From As New NnsTextBox.NnsTextBox
        Public txt商品To As New NnsTextBox.NnsTextBox
        Public txt得意先From As New NnsTextBox.NnsTextBox
        Public txt得意先To As New NnsTextBox.NnsTextBox
        Public txt担当者From As New NnsTextBox.NnsTextBox
        Public txt担当者To As New NnsTextBox.NnsTextBox
        Public txtクラスFrom As New NnsTextBox.NnsTextBox
        Public txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From As New NnsTextBox.NnsTextBox
        Public txt委託To As New NnsTextBox.NnsTextBox
        Public txtレポートFrom As New NnsTextBox.NnsTextBox
        Public txtレポートTo As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox
        Public txtレジTo As New NnsTextBox.NnsTextBox
        Public txt品番From As New NnsTextBox.NnsTextBox
        Public txt品番to As New NnsTextBox.NnsTextBox
        Public txtカラーFrom As New NnsTextBox.NnsTextBox
        Public txtカラーTo As New NnsTextBox.NnsTextBox
        Public txtサイズFrom As New NnsTextBox.NnsTextBox
        Public txtサイズTo As New NnsTextBox.NnsTextBox
        Public txt季節From As New NnsTextBox.NnsTextBox
        Public txt季節To As New NnsTextBox.NnsTextBox
        Public txt年月日From As New NnsTextBox.NnsTextBox
        Public txt年月日To As New NnsTextBox.NnsTextBox
        Public txt年月日２From As New NnsTextBox.NnsTextBox
        Public txt年月日２To As New NnsTextBox.NnsTextBox
        Public txt年月日３From As New NnsTextBox.NnsTextBox
        Public txt年月日３To As New NnsTextBox.NnsTextBox
        Public txt年月日４From As New NnsTextBox.NnsTextBox
        Public txt年月日４To As New NnsTextBox.NnsTextBox

        Public rbn2_1 As New RadioButton
        Public rbn2_2 As New RadioButton
        Public rbn2_3 As New RadioButton
        Public rbn2_4 As New RadioButton
        Public rbn2_5 As New RadioButton
        Public rbn2_6 As New RadioButton
        Public chk1_1 As New CheckBox
        Public chk1_2 As New CheckBox

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm仕入選択 As New mFrm仕入選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm季節選択 As New mFrm季節選択

        Private mtxtFrom(23) As NnsTextBox.NnsTextBox               '項目番号ごとの FROM
        Private mtxtTo(23) As NnsTextBox.NnsTextBox                 '項目番号ごとの TO
        Private mlbl名称(23) As Label
        Private mlblから(23) As Label
        Private mgbxChk(2) As GroupBox
        Private mchk(2, 8) As CheckBox
        Private mgbxRbn(3) As GroupBox
        Private mrbn(3, 8) As RadioButton

        Private mblnプログラム中 As Boolean                         'ShownGo/Disp_New_Go 中（自由選択を開かない）
        Private mbln自由選択中 As Boolean
#End Region

#Region "画面作成"
        Public Sub New()
            Me.KeyPreview = True
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.BackColor = Color.FromArgb(224, 224, 224)

            mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From,
                txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From,
                txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom,
                txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
            mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To,
                txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To,
                txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番to, txtカラーTo, txtサイズTo,
                txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}

            For intI As Integer = 1 To 23
                mlbl名称(intI) = New Label With {.Visible = False, .AutoSize = False}
                mlblから(intI) = New Label With {.Visible = False, .Text = "～", .AutoSize = False, .Width = 20}
                Me.Controls.Add(mlbl名称(intI))
                Me.Controls.Add(mlblから(intI))
                subBox_Add(mtxtFrom(intI), 100 + intI)
                subBox_Add(mtxtTo(intI), 200 + intI)
            Next

            ' チェックボックス（グループ１・２）とラジオボタン（グループ１～３）、各８個
            For intG As Integer = 1 To 3
                If intG <= 2 Then
                    mgbxChk(intG) = New GroupBox With {.Visible = False}
                    Me.Controls.Add(mgbxChk(intG))
                End If
                mgbxRbn(intG) = New GroupBox With {.Visible = False}
                Me.Controls.Add(mgbxRbn(intG))
                For intJ As Integer = 1 To 8
                    If intG <= 2 Then
                        mchk(intG, intJ) = If(intG = 1 AndAlso intJ = 1, chk1_1, If(intG = 1 AndAlso intJ = 2, chk1_2, New CheckBox))
                        mchk(intG, intJ).Tag = intG * 10 + intJ
                        AddHandler mchk(intG, intJ).CheckedChanged, AddressOf chk_CheckedChanged
                        mgbxChk(intG).Controls.Add(mchk(intG, intJ))
                    End If
                    If intG = 2 AndAlso intJ <= 6 Then
                        mrbn(intG, intJ) = New RadioButton() {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6}(intJ - 1)
                    Else
                        mrbn(intG, intJ) = New RadioButton
                    End If
                    mrbn(intG, intJ).Tag = intG * 10 + intJ
                    AddHandler mrbn(intG, intJ).CheckedChanged, AddressOf rbn_CheckedChanged
                    mgbxRbn(intG).Controls.Add(mrbn(intG, intJ))
                Next
            Next

            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)
            AddHandler CntFP.mcntFP_Click, AddressOf subFkey_実行
        End Sub

        Private Sub subBox_Add(ByVal txt As NnsTextBox.NnsTextBox, ByVal intNo As Integer)
            txt.Tag = intNo
            txt.Visible = False
            txt.TabIndex = (intNo Mod 100) * 2 + (intNo \ 200)
            AddHandler txt.Enter, AddressOf txt_Enter
            AddHandler txt.Leave, AddressOf txt_Leave
            AddHandler txt.TextChanged, AddressOf txt_TextChanged
            Me.Controls.Add(txt)
        End Sub

        ''' <summary>
        ''' 定義データから項目・グループを配置し、初期値とプリセットを表示する
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If gobjCommDB IsNot Nothing Then
                glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
            End If

            Dim intRight As Integer = CntFP.Width
            Dim intBottom As Integer = CntHP.Height
            For intI As Integer = 1 To 23
                With gudt項目Data(intI)
                    Dim blnShow As Boolean = (.mintFlag <> 0)
                    Dim intMax As Integer = .mintNnsMaxByte
                    If fnc日付項目(intI) Then
                        intMax = Math.Max(intMax, If(intI = 2, 7, 10))
                    End If
                    mlbl名称(intI).Text = Trim(.mstrName & "")
                    mlbl名称(intI).SetBounds(.mintPosX, .mintPosY + 3, 110, 18)
                    mtxtFrom(intI).MaxLength = If(intMax > 0, intMax, 32767)
                    mtxtTo(intI).MaxLength = mtxtFrom(intI).MaxLength
                    mtxtFrom(intI).SetBounds(.mintPosX + 110, .mintPosY, Math.Max(40, Math.Min(intMax, 20) * 8 + 12), 22)
                    mlblから(intI).Location = New Point(mtxtFrom(intI).Right + 2, .mintPosY + 3)
                    mtxtTo(intI).SetBounds(mlblから(intI).Right + 2, .mintPosY, mtxtFrom(intI).Width, 22)
                    mlbl名称(intI).Visible = blnShow
                    mtxtFrom(intI).Visible = blnShow
                    mlblから(intI).Visible = blnShow AndAlso .mintToTxtFlag = 1
                    mtxtTo(intI).Visible = blnShow AndAlso .mintToTxtFlag = 1
                    If blnShow Then
                        intRight = Math.Max(intRight, If(mtxtTo(intI).Visible, mtxtTo(intI), mtxtFrom(intI)).Right + 20)
                        intBottom = Math.Max(intBottom, mtxtFrom(intI).Bottom)
                    End If
                End With
            Next
            sub初期値_Set()

            For intG As Integer = 1 To 3
                If intG <= 2 Then
                    sub枠_Set(mgbxChk(intG), gudtチェックボックス項目Data(intG), intG, False, intRight, intBottom)
                End If
                sub枠_Set(mgbxRbn(intG), gudtラジオボックス項目Data(intG), intG, True, intRight, intBottom)
            Next

            Me.ClientSize = New Size(intRight, intBottom + 16 + CntFP.Height)
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' チェックボックス・ラジオボタンのグループを定義どおりに置き、プリセット（…_Chk）をつける
        ''' </summary>
        Private Sub sub枠_Set(ByVal gbx As GroupBox, ByVal udt As ボックス項目Data, ByVal intG As Integer,
                              ByVal blnRadio As Boolean, ByRef intRight As Integer, ByRef intBottom As Integer)
            gbx.Visible = (udt.mintFlag = 1)
            gbx.Text = Trim(udt.mstrGbxNm & "")
            gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
            For intJ As Integer = 1 To 8
                Dim btn As Object = If(blnRadio, CObj(mrbn(intG, intJ)), CObj(mchk(intG, intJ)))
                Dim blnFlag As Boolean = CBool(fncBox値(udt, "mblnchkNm" & intJ & "Flag"))
                btn.Visible = blnFlag
                btn.AutoSize = True
                btn.Text = Trim(fncBox値(udt, "mstrchkNm" & intJ) & "")
                btn.Location = New Point(CInt(fncBox値(udt, "mintchkNm" & intJ & "_X")), CInt(fncBox値(udt, "mintchkNm" & intJ & "_Y")))
                btn.Checked = False
            Next
            For intJ As Integer = 1 To 8
                If CBool(fncBox値(udt, "mblnchkNm" & intJ & "Flag")) AndAlso CBool(fncBox値(udt, "mblnchkNm" & intJ & "_Chk")) Then
                    If blnRadio Then
                        mrbn(intG, intJ).Checked = True
                    Else
                        mchk(intG, intJ).Checked = True
                    End If
                End If
            Next
            If gbx.Visible Then
                intRight = Math.Max(intRight, gbx.Right + 20)
                intBottom = Math.Max(intBottom, gbx.Bottom)
            End If
        End Sub

        Private Function fncBox値(ByVal udt As ボックス項目Data, ByVal strName As String) As Object
            Return GetType(ボックス項目Data).GetField(strName).GetValue(udt)
        End Function

        ''' <summary>
        ''' 年月(2)・日付(3)・年月日(20～23)
        ''' </summary>
        Private Function fnc日付項目(ByVal intItem As Integer) As Boolean
            Return intItem = 2 OrElse intItem = 3 OrElse intItem >= 20
        End Function

        ''' <summary>
        ''' 全項目に初期値を入れる（日付項目は本日）
        ''' </summary>
        Private Sub sub初期値_Set()
            For intI As Integer = 1 To 23
                With gudt項目Data(intI)
                    If fnc日付項目(intI) Then
                        mtxtFrom(intI).Text = Now.ToString(If(intI = 2, "yyyy/MM", "yyyy/MM/dd"), Globalization.CultureInfo.InvariantCulture)
                        mtxtTo(intI).Text = mtxtFrom(intI).Text
                    ElseIf intI = 16 Then
                        mtxtFrom(intI).Text = .mstrInitFrom & ""
                        mtxtTo(intI).Text = .mstrInitTo & ""
                    Else
                        mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                        mtxtTo(intI).Text = CStr(.mlngInitTo)
                    End If
                End With
            Next
        End Sub

        ''' <summary>
        ''' 表示後、プログラムの初期処理（ShownGo → Disp_New_Go）を呼ぶ
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            ' 自由選択の項目はマスターを読んでおく（全件選択）
            For Each intItem As Integer In New Integer() {1, 6, 7, 8, 19}
                If fnc自由選択項目(intItem) Then
                    sub自由選択_読込(fnc自由選択Form(intItem))
                End If
            Next
            mblnプログラム中 = True
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            mblnプログラム中 = False
        End Sub
#End Region

#Region "ファンクションキー"
        ''' <summary>
        ''' Fkey() をキー表示に反映する
        ''' </summary>
        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        ''' <summary>
        ''' F1～F12（Shift 付きは 13～24）と Enter（次の項目へ）
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
                e.Handled = True
                subFkey_実行(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
                Exit Sub
            End If
            If e.KeyCode = Keys.Enter AndAlso TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
                e.Handled = True
                e.SuppressKeyPress = True
                RaiseEvent Frmプリント範囲_TxtIn(CInt(Me.ActiveControl.Tag))
                Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                Exit Sub
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>
        ''' 許可されたキーなら、フォーカス項目のチェックの後、キーの処理と Out イベント
        ''' </summary>
        Private Sub subFkey_実行(ByVal intKey As Integer)
            If Not Fkey(intKey) Then
                Exit Sub
            End If
            If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
                sub項目_Lost(CInt(Me.ActiveControl.Tag))
            End If
            Select Case intKey
                Case 3      '中止
                    sub初期値_Set()
                    mblnERR_On = False
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                    mblnプログラム中 = True
                    RaiseEvent Frmプリント範囲_Disp_New_Go()
                    mblnプログラム中 = False
                Case 13     '担当者
                    sub担当者入力()
            End Select
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        ''' <summary>
        ''' 担当者番号を入力し、glngIni担当者とヘッダーに入れる
        ''' </summary>
        Private Sub sub担当者入力()
            Using frm As New mFrm担当者入力
                frm.txt担当者.Text = Format(glngIni担当者, "00000")
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    glngIni担当者 = frm.mlng担当者
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                End If
            End Using
        End Sub
#End Region

#Region "入力項目のイベント・チェック"
        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim intNo As Integer = CInt(sender.Tag)
            RaiseEvent Frmプリント範囲_Got(intNo)
            ' 自由選択の項目（FROM）に入ったらチェックリストを開く
            If intNo < 200 AndAlso fnc自由選択項目(intNo - 100) AndAlso Not mblnプログラム中 AndAlso Not mbln自由選択中 Then
                Me.BeginInvoke(New Action(Of Integer)(AddressOf sub自由選択_Show), intNo - 100)
            End If
        End Sub

        Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
            sub項目_Lost(CInt(sender.Tag))
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
        End Sub

        ''' <summary>
        ''' 項目を離れる時のチェック（mblnChk_Cancel の時は１回だけ省く）と Lost イベント
        ''' </summary>
        Private Sub sub項目_Lost(ByVal intNo As Integer)
            If Not mblnChk_Cancel Then
                sub入力チェック(intNo Mod 100)
            End If
            RaiseEvent Frmプリント範囲_Lost(intNo)
        End Sub

        ''' <summary>
        ''' 項目が誤りならエラーとその項目のメッセージ。正しければ、他の表示項目にも誤りがない時にエラーを消す
        ''' </summary>
        Private Sub sub入力チェック(ByVal intItem As Integer)
            Dim intErr As Integer = 0
            If Not fnc項目チェック(intItem) Then
                intErr = intItem
            Else
                For intI As Integer = 1 To 23
                    If gudt項目Data(intI).mintFlag <> 0 AndAlso Not fnc項目チェック(intI) Then
                        intErr = intI
                        Exit For
                    End If
                Next
            End If
            If intErr <> 0 Then
                mblnERR_On = True
                CntFP.mcntFPstrMsg = Trim(gudt項目Data(intErr).mstrMemo1 & "")
                CntFP.cntsubFP_Disp(5)
            ElseIf mblnERR_On Then
                mblnERR_On = False
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
        End Sub

        ''' <summary>
        ''' 範囲（InitFrom～InitTo）・日付・FROM≦TO のチェック
        ''' </summary>
        Private Function fnc項目チェック(ByVal intItem As Integer) As Boolean
            Dim strFrom As String = mtxtFrom(intItem).Text.Trim
            Dim strTo As String = mtxtTo(intItem).Text.Trim
            Dim blnTo As Boolean = (gudt項目Data(intItem).mintToTxtFlag = 1)

            If intItem = 16 Then        '品番（文字）
                Return Not blnTo OrElse String.CompareOrdinal(strFrom, strTo) <= 0
            End If

            If fnc日付項目(intItem) Then
                Dim strFormat As String = If(intItem = 2, "yyyy/MM", "yyyy/MM/dd")
                Dim dtmFrom, dtmTo As Date
                If Not Date.TryParseExact(strFrom, strFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmFrom) Then
                    Return False
                End If
                If blnTo Then
                    If Not Date.TryParseExact(strTo, strFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmTo) Then
                        Return False
                    End If
                    Return dtmFrom <= dtmTo
                End If
                Return True
            End If

            Dim lngFrom, lngTo As Long
            With gudt項目Data(intItem)
                If Not Long.TryParse(strFrom, lngFrom) OrElse lngFrom < .mlngInitFrom OrElse lngFrom > .mlngInitTo Then
                    Return False
                End If
                If blnTo Then
                    If Not Long.TryParse(strTo, lngTo) OrElse lngTo < .mlngInitFrom OrElse lngTo > .mlngInitTo Then
                        Return False
                    End If
                    Return lngFrom <= lngTo
                End If
            End With
            Return True
        End Function

        Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim intTag As Integer = CInt(sender.Tag)
            If intTag \ 10 = 1 Then
                RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
            Else
                RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
            End If
        End Sub

        Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim intTag As Integer = CInt(sender.Tag)
            If Not CType(sender, RadioButton).Checked Then
                Exit Sub
            End If
            Select Case intTag \ 10
                Case 1
                    RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 10)
                Case 2
                    RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 10)
                Case 3
                    RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 10)
            End Select
        End Sub
#End Region

#Region "自由選択"
        ''' <summary>
        ''' 店舗マスターを読み込む（まだの時）
        ''' </summary>
        Public Sub Sub店舗自由選択()
            sub自由選択_読込(gFrm店舗選択)
        End Sub

        ''' <summary>
        ''' 季節マスターを読み込む（まだの時）
        ''' </summary>
        Public Sub Sub季節自由選択()
            sub自由選択_読込(gFrm季節選択)
        End Sub

        ''' <summary>
        ''' 選択画面のマスターを読み込む（まだの時）
        ''' </summary>
        Private Sub sub自由選択_読込(ByVal frm As mFrm自由選択)
            If frm.mbln読込済 Then
                Exit Sub
            End If
            frm.mcnnMate = mcnnMate
            frm.mintKaisya = CInt(gobjCommDB.Xml初期設定.Xml会社)
            frm.sub読込()
        End Sub

        ''' <summary>
        ''' 項目の表示区分が 10/11（自由選択）で、選択画面のある項目か
        ''' </summary>
        Private Function fnc自由選択項目(ByVal intItem As Integer) As Boolean
            Return (gudt項目Data(intItem).mintFlag = 10 OrElse gudt項目Data(intItem).mintFlag = 11) AndAlso
                fnc自由選択Form(intItem) IsNot Nothing
        End Function

        Private Function fnc自由選択Form(ByVal intItem As Integer) As mFrm自由選択
            Select Case intItem
                Case 1 : Return gFrm店舗選択
                Case 6 : Return gFrm部門選択
                Case 7 : Return gFrm仕入選択
                Case 8 : Return gFrmメーカー選択
                Case 19 : Return gFrm季節選択
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' 選択画面を開き、閉じたら次の項目へ進む
        ''' </summary>
        Private Sub sub自由選択_Show(ByVal intItem As Integer)
            Dim frm As mFrm自由選択 = fnc自由選択Form(intItem)
            mbln自由選択中 = True
            sub自由選択_読込(frm)
            frm.sub選択_Show(Me)
            Me.SelectNextControl(mtxtFrom(intItem), True, True, False, True)
            mbln自由選択中 = False
        End Sub
#End Region

    End Class

End Namespace
