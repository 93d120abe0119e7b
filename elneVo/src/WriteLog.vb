' Writes a debug log named after the application title into the g_LogHome folder, keeping its file
' number in g_LogFileHandle. OpenLogFile must run before Write2Log. When g_DoDebug is off, nothing
' is opened or written.
Imports Microsoft.VisualBasic.Compatibility

Module WriteLog
  Function OpenLogFile() As Boolean
    Dim bRet As Boolean = True

    On Error GoTo Err_Open
    If (Len(g_LogHome) = 0) Then
      'Do Nothing since log file is unavailable
      Return bRet
    Else
      ' A positive handle means the log is already open, so a repeat call reuses it.
      If g_LogFileHandle > 0 Then Return bRet
      If g_DoDebug Then
        g_LogFileHandle = FreeFile()
        FileOpen(g_LogFileHandle, g_LogHome & "\" & My.Application.Info.Title & ".log", OpenMode.Append)
      End If
      Return bRet
    End If

Err_Open:
    MsgBox("Unable to Open " & g_LogHome & "\" & My.Application.Info.Title & ".log, Make sure the " & g_LogHome & " Directory is created", _
           MsgBoxStyle.Critical)
    Return False
  End Function

  Sub CloseLogFile()
    If g_DoDebug Then FileClose(g_LogFileHandle)
    g_LogFileHandle = 0
  End Sub

  Sub Write2Log(ByRef s As String)
    If g_DoDebug Then PrintLine(g_LogFileHandle, VB6.Format(Today, "mm/dd/yyyy") & " " & VB6.Format(TimeOfDay, "hh:mm:ss") & " " & s)
  End Sub
End Module
