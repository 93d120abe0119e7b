Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Module Utilities
    Public g_AppHome As String
    Public g_sHelpFile As String
    Public Sub SetAppHome()
        Const sIniFile As String = "aidist.ini"
        Dim sINISection As String

        ' On failure both globals keep their previous values, which are Nothing if this never
        ' succeeded.
        If Not IniFiles.TestIniFile(My.Application.Info.DirectoryPath & "\" & sIniFile) Then
            MsgBox("Unable to open Inifile at " & My.Application.Info.DirectoryPath & "\" & sIniFile, _
                   MsgBoxStyle.Exclamation)
        Else
            sINISection = "PATHNAMES"
            g_AppHome = IniFiles.ReadIniFile(sINISection, "APP_HOME")
            ' APP_HOME is expected without a trailing backslash. For example, "C:\Dist" gives
            ' "C:\Dist\help\dxhelp.chm". An empty APP_HOME gives "\help\dxhelp.chm".
            g_sHelpFile = g_AppHome & "\help\dxhelp.chm"
        End If

    End Sub
    Public Function GetPlanProperties(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As pelvaVan.IDxProperties
        Dim pDxEx As pelvaVan.IDxExtension
        Dim pDxProps As pelvaVan.IDxProperties
        Dim pexExt As ESRI.ArcGIS.esriSystem.IExtension

        pexExt = pApp.FindExtensionByName("Generic Districting Extension")
        ' Returns Nothing when no extension has this exact name, because pDxEx is then Nothing.
        pDxEx = pexExt
        If Not pDxEx Is Nothing Then
            pDxProps = pDxEx
            GetPlanProperties = pDxProps
        Else
            GetPlanProperties = Nothing
        End If

        ' This only drops the local references; the caller still holds the returned object.
        pDxProps = Nothing
        pDxEx = Nothing
        pexExt = Nothing

    End Function
End Module
Module Constants_Renamed
    Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    ''' <summary>
    ''' lpClassName must already hold at least nMaxCount characters, because the API writes into it.
    ''' </summary>
    Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    ' ********************************************************************************************************
    '                                       VSFLEX CONSTANTS/ENUMERATIONS
    Public Const GW_HWNDNEXT As Short = 2
    Public Const GW_CHILD As Short = 5

    '- Used with BuildDeckOpts and BuildDeckFromDDL properties
    '-   CHART_2D_PIE             1
    '-   CHART_3D_PIE             2
    '-   CHART_2D_BAR             3
    '-   CHART_3D_BAR             4
    '-   CHART_GANTT              5
    '-   CHART_LINE               6
    '-   CHART_LOG_LIN            7
    '-   CHART_2D_AREA            8
    '-   CHART_2D_SCATTER         9
    '-   CHART_POLAR              10
    '-   CHART_HI_LOW_CLOSE       11
    '-   CHART_BUBBLE             12
    '-   CHART_TAPE               13
    '-   CHART_ED_AREA            14
    '-   CHART_LOG_LOG            15
    '-   CHART_LIN_LOG            16
    '-   CHART_BOX_WHISKER        17
    '-   CHART_OPEN_HI_LOW_CLOSE  18
    '-   CHART_CANDLESTICK        19
    '-   CHART_TRUE3D_SURFACE     20
    '-   CHART_TRUE3D_SCATTER     21
    '-   CHART_TIME_SERIES        22

    Public Const CHART_2D_PIE As Short = 1
    Public Const CHART_3D_PIE As Short = 2
    Public Const CHART_2D_BAR As Short = 3
    Public Const CHART_3D_BAR As Short = 4
    Public Const CHART_GANTT As Short = 5
    Public Const CHART_LINE As Short = 6
    Public Const CHART_LOG_LIN As Short = 7
    Public Const CHART_2D_AREA As Short = 8
    Public Const CHART_2D_SCATTER As Short = 9
    Public Const CHART_POLAR As Short = 10
    Public Const CHART_HI_LOW_CLOSE As Short = 11
    Public Const CHART_BUBBLE As Short = 12
    Public Const CHART_TAPE As Short = 13
    Public Const CHART_ED_AREA As Short = 14
    Public Const CHART_LOG_LOG As Short = 15
    Public Const CHART_LIN_LOG As Short = 16
    Public Const CHART_BOX_WHISKER As Short = 17
    Public Const CHART_OPEN_HI_LOW_CLOSE As Short = 18
    Public Const CHART_CANDLESTICK As Short = 19
    Public Const CHART_TRUE3D_SURFACE As Short = 20
    Public Const CHART_TRUE3D_SCATTER As Short = 21
    Public Const CHART_TIME_SERIES As Short = 22

    '- Used with BuildDeckOpts
    '-   CHART_DEFAULT_BAR            0
    '-   CHART_HORIZONTAL_BAR         1
    '-   CHART_STACKED_BAR            2
    '-   CHART_HORIZONTAL_STACKED_BAR 3
    '-   CHART_FLOATING_BAR           8
    '-   CHART_HORIZONTAL_FLOATING_BAR 9
    '-   CHART_PARETO_BAR             10
    '-   CHART_HORIZONTAL_PARETO_BAR  11

    Public Const CHART_DEFAULT_BAR As Short = 0
    Public Const CHART_HORIZONTAL_BAR As Short = 1
    Public Const CHART_STACKED_BAR As Short = 2
    Public Const CHART_HORIZONTAL_STACKED_BAR As Short = 3
    ''' <summary>
    ''' Style values 4 to 7 are not defined here.
    ''' </summary>
    Public Const CHART_FLOATING_BAR As Short = 8
    Public Const CHART_HORIZONTAL_FLOATING_BAR As Short = 9
    Public Const CHART_PARETO_BAR As Short = 10
    Public Const CHART_HORIZONTAL_PARETO_BAR As Short = 11

    ''' <summary>
    ''' 3 is CHART_2D_BAR and 1 is CHART_HORIZONTAL_BAR, so the default chart is a horizontal 2D
    ''' bar.
    ''' </summary>
    Public Const DEF_CHART_TYPE As Short = 3
    Public Const DEF_CHART_STYLE As Short = 1

    '- Property: BorderStyle (Short)
    '-   Border style
    '-   
    '-   Constant    Value
    '-   None        0
    '-   Fixed Single    1
    '-   Sizable     2 (default)

End Module

''' <summary>
''' Most inputs are write-only; only ChartType can be read back. Set them before calling BuildChart.
''' </summary>
Public Interface IChartControl
    WriteOnly Property ChartBorderStyle() As BorderStyle
    WriteOnly Property Table() As ESRI.ArcGIS.Geodatabase.ITable
    WriteOnly Property FieldName() As String
    Property ChartType() As Short
    WriteOnly Property ChartTitle() As String
    WriteOnly Property TemporaryImagePath() As String

    Sub BuildChart()
End Interface
'========================================================================
' Module IniFiles
'
' An ini file (normally associated with Microsoft Windows 3.x) consists
' of the following components:
'
' An ini file is divided into sections identified by a string inside
' square brackets. A section may contain k/v pairs, one per line:
'
'     [section name]
'     key=value
'
' The ini file is optionally terminated by a null char, which Visual
' Basic calls vbNullChar or Chr$(0).
'========================================================================
Module IniFiles

    ' Retrieves a string from the specified section in an initialization file.
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias _
            "GetPrivateProfileStringA" _
           (ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As String, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer

    ' Copies a string into the specified section of an initialization file.
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias _
            "WritePrivateProfileStringA" _
           (ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) As Integer

    Private mIniFile As String

    Public Function TestIniFile(ByRef FilePath As String) As Boolean

        mIniFile = FilePath
        ' Dir with FileAttribute.Normal does not match hidden or system files, so such an ini file
        ' counts as missing here. The path is kept in mIniFile even when the test fails.
        TestIniFile = Len(Dir(FilePath, _
                      FileAttribute.Normal)) > 0
    End Function

    ' Retrieves the value of a key in a section of the ini file.
    Public Function ReadIniFile(ByVal strSection As String, _
                               ByVal strKey As String) As String
        Dim strBuf As String
        Dim lngLen As Integer

        ' the buffer is a string of 255 spaces:
        strBuf = Space(255)

        ' Reads from mIniFile, so TestIniFile must run first. Values longer than the 254
        ' characters that fit before the terminator come back cut short.
        lngLen = GetPrivateProfileString(strSection, strKey, "", strBuf, _
                                         255, mIniFile)

        ' the API function returns the length of the returned string; if it's
        ' 0, it means that the section/key pair couldn't be found:
        If lngLen > 0 Then
            ' strip trailing Null if one exists:
            ReadIniFile = RTrim$(StripTerminator(strBuf))
        Else
            ' A missing section, a missing key and an empty value all give "", so callers cannot
            ' tell them apart.
            ReadIniFile = ""
        End If

        ' release memory:
        strBuf = ""
    End Function

    Private Function StripTerminator(ByVal strString As String) As String
        Dim intZeroPos As Int16
        intZeroPos = InStr(strString, vbNullChar)
        If intZeroPos > 0 Then
            ' Cuts at the first null, dropping the unused padding after it. For example, "C:\Dist"
            ' plus a null plus spaces gives "C:\Dist". The later RTrim$ also removes any real
            ' trailing spaces from the value.
            StripTerminator = Left$(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function

End Module
