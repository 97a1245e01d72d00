''' <summary>
''' 条件設定（プリンター）
''' SKELETON: completed by the issue "Shift+F5 設定: choose the report printer".
''' </summary>
Public Class FrmMT2222_設定
    Inherits System.Windows.Forms.Form
End Class
