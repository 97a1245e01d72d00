'//=====================================================================================
'// Stand-in for the suite's extraction engine, Frm集計明細.
'// SKELETON: declarations only; completed by the issue
'// "Extraction and F8 ＣＳＶ for all six periods".
'//=====================================================================================
Imports Npgsql

Namespace Frm集計明細

    Public Structure Para基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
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
        Public gPara取得(60) As Para取得
        Public gPara明細(20) As Para取得
        Public gParaヒント(10) As Paraヒント
        Public gudtOutTable_1 As New DataTable
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gstrHINBANFrom As String
        Public gstrHINBANTo As String

        Public mudtTENPO_SET() As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mudtBUMON_SET() As Integer
        Public mintBUMON_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtSIIRE_SET() As Integer
        Public mintSIIRE_Free_MAX As Integer
        Public mblnSiireFree As Boolean
        Public mudtMAKER_SET() As Integer
        Public mintMAKER_Free_MAX As Integer
        Public mblnMakerFree As Boolean
        Public mudtKISETU_SET() As Integer
        Public mintKISETU_Free_MAX As Integer
        Public mblnKisetuFree As Boolean

        Public Sub subPara_new()
        End Sub
        Public Sub sub取得_new()
        End Sub
        Public Sub sub明細_new()
        End Sub
        Public Sub sub基本Group_new()
        End Sub
        Public Sub subGroup_new()
        End Sub

    End Class

End Namespace
