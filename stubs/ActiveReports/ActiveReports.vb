'//=====================================================================================
'// Stand-in for the report engine (ActiveReports).
'// SKELETON: completed by the issue "Report: F5 表示 preview, F6 即印字 print, F7 ＰＤＦ".
'//=====================================================================================
Namespace ActiveReports
    Public Class SectionReport
    End Class
End Namespace

Namespace ActiveReports.Export.Pdf
    Public Class PdfExport
    End Class
End Namespace
