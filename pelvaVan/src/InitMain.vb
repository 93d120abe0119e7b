Module InitMain
    ' All members are shared across the system to this minimum set of globals
    Public g_AppHome As String
    Public g_LogHome As String
    Public g_bDebug As Boolean

    Public Sub SetAppHome()

        ' Locates .ini file and identifies application home directory

        Dim strIniFile As String
        Dim strSection As String
        Dim strDODEBUG As String

        ' The INI file must sit in the same folder as the running application.
        strIniFile = My.Application.Info.DirectoryPath & "\aidist.ini"

        If Not TestIniFile(strIniFile) Then
            ' If the file is missing, the three globals are left unchanged.
            MsgBox("Unable to open Inifile at " & My.Application.Info.DirectoryPath & "\aidist.ini", _
                MsgBoxStyle.Exclamation)
        Else
            strSection = "PATHNAMES"
            g_AppHome = ReadIniFile(strSection, "APP_HOME")
            g_LogHome = ReadIniFile(strSection, "LOG_HOME")

            strSection = "DEBUG"
            strDODEBUG = ReadIniFile(strSection, "DODEBUG")
            ' Only "Y" or "y" turns debugging on. A missing key or any other value turns it off.
            If UCase(strDODEBUG) = "Y" Then
                g_bDebug = True
            Else
                g_bDebug = False
            End If

        End If
    End Sub

End Module
