Imports esriDistGenUM

Module InitMain

    Public g_AppHome As String
    Public g_sHelpFile As String
    Public g_bImportPlan As Boolean
    'For public release
    Public g_serverName As String
    Public g_uploader As String
    Public g_pyScriptHome As String
    Public g_pyArcGISVersion As String
    Public g_pyLocation As String

    ''' <summary>
    ''' The only start-up work is reading the application home from the ini file.
    ''' </summary>
    Public Sub Main()
        ' While .NET applications don't need to be initialized
        ' Init routine provided in case initialization is required.

        ' Initialize the AppHome value
        SetAppHome()

    End Sub
    Public Sub SetAppHome()

      Dim sTmp As String
      Dim sKey As String

        ' Get the application home directory from the Ini file
     sTmp = My.Application.Info.DirectoryPath & "\aidist.ini"

     ' When the ini file is missing, g_AppHome and g_sHelpFile stay Nothing.
     If Not (IniFiles.TestIniFile(sTmp)) Then
         MsgBox("Unable to open Inifile at " & My.Application.Info.DirectoryPath & "\aidist.ini", vbExclamation)
         Exit Sub
      End If

      ' These must match entries in aidist.ini file on client
      sKey = "PATHNAMES"
      g_AppHome = IniFiles.ReadIniFile(sKey, "APP_HOME")
        ' For example, APP_HOME "D:\Dist" gives "D:\Dist\help\dxhelp.chm".
        g_sHelpFile = g_AppHome & "\help\dxhelp.chm"

    End Sub
End Module
