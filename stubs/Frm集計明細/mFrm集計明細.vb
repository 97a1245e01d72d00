'//=====================================================================================
'// Stand-in for the suite's extraction engine, Frm集計明細: from the parameters the
'// program sets (gPara基本 / gPara取得 / gPara明細 / gParaヒント and the free-selection
'// lists) ShowDialog runs one aggregate query on the stand-in database (urtzm: sales
'// lines, kyaku: customer counts) into gudtOutTable_1. No window is shown.
'//=====================================================================================
Imports System.Linq
Imports Npgsql

Namespace Frm集計明細

    Public Structure Para基本
        Public blnWhereFlag As Boolean                  '抽出条件あり
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer                      'グループ順(0～)、-1:グループなし
    End Structure

    Public Structure Para取得
        Public blnGetFlag As Boolean
    End Structure

    Public Structure Paraヒント
        Public strHinto As String
    End Structure

    Public Class mFrm集計明細
        Inherits System.Windows.Forms.Form

        Public gcnnMate As NpgsqlConnection
        Public gPara基本(40) As Para基本
        Public gPara取得(60) As Para取得                 '51:売上 39:客数
        Public gPara明細(20) As Para取得                 '1:KOSU 4:URKEI 6:KSUU 7:UNEBIK 11:SORI
        Public gParaヒント(10) As Paraヒント
        Public gudtOutTable_1 As New DataTable
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gstrHINBANFrom As String
        Public gstrHINBANTo As String

        Public mudtTENPO_SET() As Long
        Public mintTENPO_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mudtBUMON_SET() As Long
        Public mintBUMON_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtSIIRE_SET() As Long
        Public mintSIIRE_Free_MAX As Integer
        Public mblnSiireFree As Boolean
        Public mudtMAKER_SET() As Long
        Public mintMAKER_Free_MAX As Integer
        Public mblnMakerFree As Boolean
        Public mudtKISETU_SET() As Long
        Public mintKISETU_Free_MAX As Integer
        Public mblnKisetuFree As Boolean

        ''' <summary>
        ''' gPara基本の項目番号 → 売上明細(urtzm)の列名。客数(kyaku)は日付・店舗・客層・レジだけ持つ
        ''' </summary>
        Private Shared ReadOnly mdic項目列 As New Dictionary(Of Integer, String) From {
            {1, "uriymd"}, {3, "tenpo"}, {4, "bcls"}, {5, "scls"}, {6, "bumon"}, {7, "siire"},
            {8, "maker"}, {9, "class"}, {10, "shcd"}, {11, "tanto"}, {12, "tokui"}, {13, "kykso"},
            {19, "itaku"}, {20, "regi"}, {26, "hinban"}, {27, "color"}, {28, "size"}, {29, "kisetu"}}
        Private Shared ReadOnly mint客数項目() As Integer = {1, 3, 13, 20}

        ''' <summary>
        ''' gPara明細の番号 → 集計する列(出力名は 取得の接頭語 ＋ 列名の大文字)
        ''' </summary>
        Private Shared ReadOnly mdic明細列 As New Dictionary(Of Integer, String) From {
            {1, "KOSU"}, {4, "URKEI"}, {6, "KSUU"}, {7, "UNEBIK"}, {11, "SORI"}}

        Public Sub New()
            subPara_new()
        End Sub

#Region "パラメータ初期化"
        ''' <summary>
        ''' すべてのパラメータを初期化する
        ''' </summary>
        Public Sub subPara_new()
            For i As Integer = 0 To gPara基本.Length - 1
                gPara基本(i).blnWhereFlag = False
                gPara基本(i).lngFrom = 0
                gPara基本(i).lngTo = 0
            Next
            sub取得_new()
            sub明細_new()
            sub基本Group_new()
            subGroup_new()
            For i As Integer = 0 To gParaヒント.Length - 1
                gParaヒント(i).strHinto = ""
            Next
            gstrHINBANFrom = ""
            gstrHINBANTo = ""
            gintTanaDate = 0
            ReDim mudtTENPO_SET(-1) : mintTENPO_Free_MAX = 0 : mblnTenpoFree = False
            ReDim mudtBUMON_SET(-1) : mintBUMON_Free_MAX = 0 : mblnBumonFree = False
            ReDim mudtSIIRE_SET(-1) : mintSIIRE_Free_MAX = 0 : mblnSiireFree = False
            ReDim mudtMAKER_SET(-1) : mintMAKER_Free_MAX = 0 : mblnMakerFree = False
            ReDim mudtKISETU_SET(-1) : mintKISETU_Free_MAX = 0 : mblnKisetuFree = False
        End Sub

        ''' <summary>
        ''' 取得区分(gPara取得)だけを初期化する
        ''' </summary>
        Public Sub sub取得_new()
            Array.Clear(gPara取得, 0, gPara取得.Length)
        End Sub

        ''' <summary>
        ''' 明細区分(gPara明細)だけを初期化する
        ''' </summary>
        Public Sub sub明細_new()
            Array.Clear(gPara明細, 0, gPara明細.Length)
        End Sub

        ''' <summary>
        ''' 基本項目のグループ順(gPara基本().intGroup)だけを初期化する。抽出条件は残す
        ''' </summary>
        Public Sub sub基本Group_new()
            For i As Integer = 0 To gPara基本.Length - 1
                gPara基本(i).intGroup = -1
            Next
        End Sub

        ''' <summary>
        ''' 集計単位(gintBaraType 0:グループ集計)だけを初期化する
        ''' </summary>
        Public Sub subGroup_new()
            gintBaraType = 0
        End Sub
#End Region

#Region "抽出"
        ''' <summary>
        ''' 画面は出さず、パラメータどおりに抽出して gudtOutTable_1 に入れる
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            ' Shadows hides Form.ShowDialog only for calls made through an mFrm集計明細 reference. A
            ' call through a Form-typed reference still runs the real modal window. This version
            ' always returns OK, even when the query fills no rows.
            Dim bln客数 As Boolean = gPara取得(39).blnGetFlag
            Dim strTable As String = If(bln客数, "kyaku", "urtzm")
            Dim strPrefix As String = If(bln客数, "KYAKU_", "URIALL_")
            Dim lstSelect As New List(Of String)
            Dim lstGroup As New List(Of String)
            Dim lstWhere As New List(Of String)

            Using cmd As New NpgsqlCommand("", gcnnMate)
                'グループ項目(グループ順)
                For Each intNo As Integer In mdic項目列.Keys.Where(Function(n) gPara基本(n).intGroup >= 0 And fnc項目あり(n, bln客数)).
                                                             OrderBy(Function(n) gPara基本(n).intGroup)
                    lstGroup.Add(mdic項目列(intNo))
                    lstSelect.Add(mdic項目列(intNo) & " AS ""G" & mdic項目列(intNo).ToUpper & """")
                Next
                '集計項目
                For Each intNo As Integer In mdic明細列.Keys
                    If gPara明細(intNo).blnGetFlag Then
                        lstSelect.Add("COALESCE(SUM(" & mdic明細列(intNo).ToLower & "), 0) AS """ & strPrefix & mdic明細列(intNo) & """")
                    End If
                Next
                '抽出条件
                For Each intNo As Integer In mdic項目列.Keys
                    If gPara基本(intNo).blnWhereFlag And fnc項目あり(intNo, bln客数) Then
                        Dim strCol As String = mdic項目列(intNo)
                        Dim lstFree() As Long = fnc自由選択(intNo)
                        If lstFree IsNot Nothing Then
                            lstWhere.Add(strCol & " = ANY(@p" & intNo & ")")
                            cmd.Parameters.AddWithValue("p" & intNo, lstFree)
                        ElseIf intNo = 26 Then
                            lstWhere.Add(strCol & " BETWEEN @f26 AND @t26")
                            cmd.Parameters.AddWithValue("f26", If(gstrHINBANFrom, ""))
                            cmd.Parameters.AddWithValue("t26", If(gstrHINBANTo, ""))
                        Else
                            lstWhere.Add(strCol & " BETWEEN @f" & intNo & " AND @t" & intNo)
                            cmd.Parameters.AddWithValue("f" & intNo, gPara基本(intNo).lngFrom)
                            cmd.Parameters.AddWithValue("t" & intNo, gPara基本(intNo).lngTo)
                        End If
                    End If
                Next

                Dim strHint As String = String.Concat(gParaヒント.Select(Function(h) h.strHinto))
                cmd.CommandText = "SELECT " & strHint & String.Join(", ", lstSelect) & " FROM " & strTable &
                    If(lstWhere.Count > 0, " WHERE " & String.Join(" AND ", lstWhere), "") &
                    If(lstGroup.Count > 0, " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup), "")

                gudtOutTable_1.Clear()
                gudtOutTable_1.Columns.Clear()
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(gudtOutTable_1)
                End Using
            End Using
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' 項目が抽出するテーブルにあるか(客数は日付・店舗・客層・レジだけ)
        ''' </summary>
        Private Shared Function fnc項目あり(ByVal intNo As Integer, ByVal bln客数 As Boolean) As Boolean
            Return Not bln客数 OrElse mint客数項目.Contains(intNo)
        End Function

        ''' <summary>
        ''' 自由選択中の項目はそのコード一覧、それ以外は Nothing
        ''' </summary>
        Private Function fnc自由選択(ByVal intNo As Integer) As Long()
            Select Case intNo
                Case 3 : If mblnTenpoFree Then Return mudtTENPO_SET.Take(mintTENPO_Free_MAX).ToArray()
                Case 6 : If mblnBumonFree Then Return mudtBUMON_SET.Take(mintBUMON_Free_MAX).ToArray()
                Case 7 : If mblnSiireFree Then Return mudtSIIRE_SET.Take(mintSIIRE_Free_MAX).ToArray()
                Case 8 : If mblnMakerFree Then Return mudtMAKER_SET.Take(mintMAKER_Free_MAX).ToArray()
                Case 29 : If mblnKisetuFree Then Return mudtKISETU_SET.Take(mintKISETU_Free_MAX).ToArray()
            End Select
            Return Nothing
        End Function
#End Region

    End Class

End Namespace
