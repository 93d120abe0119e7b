Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO

''' <summary>
''' Process-wide settings and connections. Every g_ field stays Nothing or empty until
''' Initialize has run, so it must be called before any of them is read.
''' </summary>
Public Module InitMain
    Private Const INIFILE As String = "aidist.ini"

    Public g_DxAdmin As DxAdmin_ado
    Public g_conDxUser As ConUtilADONET
    Public g_conDxAdmin As ConUtilADONET
    Public g_conDxData As ConUtilADONET
    Public g_ActivePlan As esriDistGenPlan.IPlanProperties
    Public g_DxSql As DxSQLADO
    Public g_DxUserInfo As New DxUserInfo
    Public g_LogFileHandle As Short

    Public g_AppHome As String
    Public g_LogHome As String
    Public g_PlanHome As String
    Public g_TempFolder As String
    Public g_DxIntranet As String
    Public g_Templates As String

    Public g_DoDebug As Boolean

    Public g_ServerName As String
    Public g_ServerInstance As String
    Public g_DataSource As String
    Public g_DataProvider As String
    Public g_Provider As String

    Public g_AdminUser As String

    Public g_FileName As String 'The entire pathname of the personal GDB
    Public g_UserName As String 'Name of the current user
    Public g_DxVersion As String 'Version of Dx Workbench (ENTERPRISE or PERSONAL)
    Public g_sDXMSuffix As String  ' Table suffix used in the User Databases (SG, CT, TR, BG, BL, CN)
    Public g_sUserName As String ' NT user name

    Private sUserName As String

    Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

#Region " Shared Subroutines  "
    Private g_initialized As Boolean = False
    Public Sub Initialize()
        ' Initialize runs at most once per process. The flag is set before the ini check, so
        ' if the first call stops at a missing ini file, later calls return at once with every
        ' setting still empty.
        If (g_initialized) Then Exit Sub

        g_initialized = True
        Dim sSection As String
        Dim sKey As String
        Dim sValue As String
        ' The ini file is looked up beside the application directory that My.Application.Info
        ' reports, not in the current working directory.
        Dim sIniPath As String = My.Application.Info.DirectoryPath + "\" + INIFILE
        If Not TestIniFile(sIniPath) Then
            MsgBox("Unable to open Inifile at " + My.Application.Info.DirectoryPath + "\" + INIFILE, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'Call ReadIniFile within a section and key to get the string value.
        Dim msg As String = "Initializing the global path names from " + My.Application.Info.DirectoryPath +
            "\" + INIFILE

        Write2Log(msg)
        Call InitGlobalPathNames()
        g_sDXMSuffix = "_dxm"
        ' StrComp with the default binary compare needs exactly "Y". A value of "y" or "Yes",
        ' or a missing key (read as ""), leaves debugging off.
        g_DoDebug = StrComp(ReadIniFile("DEBUG", "DODEBUG"), "Y") = 0
        If (g_DoDebug) Then
            OpenLogFile()
        End If

        msg = "Initializing the global server variables"
        Write2Log(msg)
        ' The server variables are read before g_DxAdmin is created, and g_DxAdmin must exist
        ' before InitGlobalConnectionClasses, which takes its three connect strings from it.
        Call InitGlobalServerVariables()
        g_DxAdmin = New DxAdmin_ado
        g_DxAdmin.AdminPassword = "<ADMIN_PASSWORD>"
        g_DxSql = New DxSQLADO

        msg = "Initializing global server connection classes"
        Write2Log(msg)
        Call InitGlobalConnectionClasses()

        'Get the ntuser name
        Dim ilen As Integer = 199
        ' The buffer holds 200 null characters but 199 is passed as its size. The name comes
        ' back null-terminated, and Left keeps only what precedes the first null. If the call
        ' fails the buffer stays all nulls, InStr returns 1 and the name becomes "".
        Dim sName As String = New String(Chr(0), 200)
        GetUserName(sName, ilen)
        g_sUserName = Left(sName, InStr(sName, Chr(0)) - 1)

    End Sub

    Private Sub InitGlobalPathNames()
        'Initialize global strings that store common path names
        ' Get the section
        Dim sSection As String = "PATHNAMES"
        g_AppHome = ReadIniFile(sSection, "APP_HOME")
        g_PlanHome = ReadIniFile(sSection, "PLAN_HOME")
        g_LogHome = ReadIniFile(sSection, "LOG_HOME")
        g_Templates = ReadIniFile(sSection, "TEMPLATES")
        g_TempFolder = ReadIniFile(sSection, "DXTEMP_HOME")

        ' The version is always PERSONAL; no ini key is read for it.
        g_DxVersion = "PERSONAL"

    End Sub
    Private Sub InitGlobalServerVariables()
        ' Get the section
        Dim sSection As String = "DX_ADMIN"
        g_FileName = ReadIniFile(sSection, "MDB_FILE")
        g_AdminUser = ReadIniFile(sSection, "USER")
        g_ServerName = ReadIniFile(sSection, "SERVER")
        g_ServerInstance = ReadIniFile(sSection, "INSTANCE")
        g_DataSource = ReadIniFile(sSection, "DATA_SOURCE")
        g_Provider = ReadIniFile(sSection, "PROVIDER")
        ' The data provider is fixed to Jet OLEDB 4.0. The PROVIDER key only fills g_Provider.
        g_DataProvider = "Microsoft.Jet.OLEDB.4.0"
    End Sub
    Private Sub InitGlobalConnectionClasses()

        'Establish a user type connection
        g_conDxUser = New ConUtilADONET
        g_conDxUser.ConnectString = g_DxAdmin.GetDxUserConnectString

        'Establish a dx_admin type connection
        g_conDxAdmin = New ConUtilADONET
        g_conDxAdmin.ConnectString = g_DxAdmin.GetDxAdminConnectString

        'Establish a dx_data type connection
        g_conDxData = New ConUtilADONET
        g_conDxData.ConnectString = g_DxAdmin.GetDxDataConnectString
    End Sub
#End Region

End Module
''' <summary>
''' Asks Windows for the user name through WNetGetUser. Passing an empty local name
''' requests the current user of the process rather than the user of a mapped drive.
''' </summary>
Friend Module NetUserId
    ' Error codes from winerror.h
    Private Const NoError As Short = 0
    Public Declare Function WNetGetUser Lib "mpr.dll" Alias "WNetGetUserA" (ByVal lpName As String, ByVal lpUserName As String, ByRef lpnLength As Integer) As Integer

    Public Function GetNTUserID() As String
        Dim sRet As String
        Dim iRet As Short
        Dim szBuf As String
        Dim nlen As Integer
        Dim szLocalName As Object = ""
        sRet = ""
        ' The buffer has 256 spaces and 255 is passed as its length, which leaves room for the
        ' terminating null that the call writes.
        szBuf = Space(256)
        iRet = WNetGetUser(szLocalName, szBuf, 255)
        ' Any nonzero return leaves the result as "".
        If iRet = NoError Then
            sRet = Left(szBuf, InStr(szBuf, Chr(0)) - 1)
        End If
        GetNTUserID = sRet
    End Function
End Module
