'//=====================================================================================
'// Stand-in for the free-selection forms of the suite's shared print-range dialog
'// (store, department, supplier, maker and season): one checklist form over a master
'// table of the stand-in database, with the member names the program reads.
'//=====================================================================================
Imports Npgsql

Namespace Frmプリント範囲

    ''' <summary>
    ''' 自由選択（マスターのコード・名称のチェックリスト）
    ''' </summary>
    Public Class mFrm自由選択
        Inherits System.Windows.Forms.Form

        Public mcnnMate As NpgsqlConnection
        Public mintKaisya As Integer                             '会社(店舗マスター用)
        Public mbln読込済 As Boolean

        Protected mint選択件数 As Integer
        Protected mint選択Cd() As Integer
        Protected mbln選択() As Boolean

        Private mstrSQL As String
        Private mclb選択 As New CheckedListBox
        Private mbtnOK As New Button
        Private mbtnCancel As New Button

        ''' <param name="strTitle">画面タイトル</param>
        ''' <param name="strSQL">コード・名称を返すSQL（会社は @kaisya）</param>
        Public Sub New(ByVal strTitle As String, ByVal strSQL As String)
            mstrSQL = strSQL
            Me.Text = strTitle
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(320, 400)
            mclb選択.SetBounds(8, 8, 304, 346)
            mclb選択.CheckOnClick = True
            mbtnOK.SetBounds(148, 362, 80, 28)
            mbtnOK.Text = "OK"
            mbtnOK.DialogResult = DialogResult.OK
            mbtnCancel.SetBounds(232, 362, 80, 28)
            mbtnCancel.Text = "キャンセル"
            mbtnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = mbtnOK
            Me.CancelButton = mbtnCancel
            Me.Controls.AddRange(New Control() {mclb選択, mbtnOK, mbtnCancel})
            ReDim mint選択Cd(-1)
            ReDim mbln選択(-1)
        End Sub

        ''' <summary>
        ''' マスターを読み込む（全件選択済み）
        ''' </summary>
        Public Sub sub読込()
            Dim lstCd As New List(Of Integer)
            mclb選択.Items.Clear()
            Using cmd As New NpgsqlCommand(mstrSQL, mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lstCd.Add(Convert.ToInt32(rdr(0)))
                        mclb選択.Items.Add(rdr(0).ToString & "  " & rdr(1).ToString)
                    End While
                End Using
            End Using
            mint選択件数 = lstCd.Count
            mint選択Cd = lstCd.ToArray
            ReDim mbln選択(mint選択件数 - 1)
            For intI As Integer = 0 To mint選択件数 - 1
                mbln選択(intI) = True
            Next
            mbln読込済 = True
            sub選択_反映()
        End Sub

        ''' <summary>
        ''' チェックリストを開き、ＯＫなら選択を反映する
        ''' </summary>
        Public Sub sub選択_Show(ByVal owner As IWin32Window)
            For intI As Integer = 0 To mint選択件数 - 1
                mclb選択.SetItemChecked(intI, mbln選択(intI))
            Next
            If Me.ShowDialog(owner) = DialogResult.OK Then
                For intI As Integer = 0 To mint選択件数 - 1
                    mbln選択(intI) = mclb選択.GetItemChecked(intI)
                Next
                sub選択_反映()
            End If
        End Sub

        ''' <summary>
        ''' 選択結果をプログラムが読むメンバーに写す
        ''' </summary>
        Protected Overridable Sub sub選択_反映()
        End Sub

        ''' <summary>
        ''' 選択結果を 選択Data の配列にする（仕入先・メーカー・季節）
        ''' </summary>
        Protected Function fnc選択Data() As 選択Data()
            Dim udt(mint選択件数 - 1) As 選択Data
            For intI As Integer = 0 To mint選択件数 - 1
                udt(intI).intCd = mint選択Cd(intI)
                udt(intI).blnSEL = mbln選択(intI)
            Next
            Return udt
        End Function

    End Class

    ''' <summary>店舗選択の１件</summary>
    Public Structure 店舗選択Data
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    ''' <summary>部門選択の１件</summary>
    Public Structure 部門選択Data
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure

    ''' <summary>仕入先・メーカー・季節選択の１件</summary>
    Public Structure 選択Data
        Public blnSEL As Boolean
        Public intCd As Integer
    End Structure

    ''' <summary>店舗自由選択</summary>
    Public Class mFrm店舗選択
        Inherits mFrm自由選択
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As 店舗選択Data

        Public Sub New()
            MyBase.New("店舗選択", "SELECT tenpo, nm FROM tenpo WHERE kaisya = @kaisya ORDER BY tenpo")
        End Sub

        Protected Overrides Sub sub選択_反映()
            mintTenpo_Max = mint選択件数
            ReDim mudtTENPO_SET(mint選択件数 - 1)
            For intI As Integer = 0 To mint選択件数 - 1
                mudtTENPO_SET(intI).intCd = mint選択Cd(intI)
                mudtTENPO_SET(intI).blnTSEL = mbln選択(intI)
            Next
        End Sub
    End Class

    ''' <summary>部門自由選択</summary>
    Public Class mFrm部門選択
        Inherits mFrm自由選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As 部門選択Data

        Public Sub New()
            MyBase.New("部門選択", "SELECT cd, nm FROM bumon ORDER BY cd")
        End Sub

        Protected Overrides Sub sub選択_反映()
            mintBumon_Max = mint選択件数
            ReDim mudtBUMON_SET(mint選択件数 - 1)
            For intI As Integer = 0 To mint選択件数 - 1
                mudtBUMON_SET(intI).intCd = mint選択Cd(intI)
                mudtBUMON_SET(intI).blnBSEL = mbln選択(intI)
            Next
        End Sub
    End Class

    ''' <summary>仕入先自由選択</summary>
    Public Class mFrm仕入選択
        Inherits mFrm自由選択
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As 選択Data

        Public Sub New()
            MyBase.New("仕入先選択", "SELECT cd, nm FROM siire ORDER BY cd")
        End Sub

        Protected Overrides Sub sub選択_反映()
            mintSiire_Max = mint選択件数
            mudtSiire_SET = fnc選択Data()
        End Sub
    End Class

    ''' <summary>メーカー自由選択</summary>
    Public Class mFrmメーカー選択
        Inherits mFrm自由選択
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As 選択Data

        Public Sub New()
            MyBase.New("メーカー選択", "SELECT cd, nm FROM maker ORDER BY cd")
        End Sub

        Protected Overrides Sub sub選択_反映()
            mintmaker_Max = mint選択件数
            mudtmaker_SET = fnc選択Data()
        End Sub
    End Class

    ''' <summary>季節自由選択</summary>
    Public Class mFrm季節選択
        Inherits mFrm自由選択
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As 選択Data

        Public Sub New()
            MyBase.New("季節選択", "SELECT cd, nm FROM kisetu ORDER BY cd")
        End Sub

        Protected Overrides Sub sub選択_反映()
            mintKisetu_Max = mint選択件数
            mudtKISETU_SET = fnc選択Data()
        End Sub
    End Class

End Namespace
