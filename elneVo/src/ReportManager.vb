' Lets COM callers open the report form modally, disposing it after it closes.
Imports System.Runtime.InteropServices
<ProgId("ReportManager_NET.ReportManager")> _
Public Class ReportManager
    Public Sub ShowReportWin()
        Dim reportForm As New frmReport
        reportForm.ShowDialog()
        reportForm.Dispose()
    End Sub
End Class
