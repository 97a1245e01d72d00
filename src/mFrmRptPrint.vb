''' <summary>
''' 帳票出力（プレビュー・印刷・ＰＤＦ）
''' SKELETON: completed by the issue "Report: F5 表示 preview, F6 即印字 print, F7 ＰＤＦ".
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form
End Class
