' Shared helpers for the districting commands. SetAppHome reads the application home from
' aidist.ini beside the running assembly and derives the help-file path into module-wide globals
' that the commands read. GetPlanProperties finds the districting extension by name.
' GetPlanGeographyLayer scans the focus map for the feature layer whose dataset matches the plan
' geography table.
Option Strict Off
Option Explicit On

Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB

Module UtilityFunctions

Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\UnionManager\UtilityFunctions.bas"

    ''' <summary>
    ''' Both globals are set by SetAppHome and stay unset if the INI file is missing.
    ''' </summary>
    Public g_AppHome As String
    Public g_sHelpFile As String

    
''' Used to initialize the return to the Districting home location from within the tool,
''' read the inifile from out of the application info area
    Public Sub SetAppHome()

        Dim sKeyPath As String
        Dim sSection As String
        Dim sInifileName = My.Application.Info.DirectoryPath & "\aidist.ini"

        ' TestIniFile also records the path for the ReadIniFile call below, so it must run first.
        If IniFiles.TestIniFile(sInifileName) = False Then
            MsgBox("Unable to open Inifile at " & My.Application.Info.DirectoryPath & "\aidist.ini", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Find the app home dir, which was loaded in main menu during initialization
        sSection = "PATHNAMES"
        g_AppHome = IniFiles.ReadIniFile(sSection, "APP_HOME")
        g_sHelpFile = g_AppHome & "\help\dxhelp.chm" 'needed here for any dxedit, or dxhistory methods

    End Sub

    Public Function GetPlanProperties(ByRef pApp As IApplication) As IDxProperties

        Dim pExt As IExtension
        Dim pDxExt As IDxExtension
        Dim pDxProps As IDxProperties


        ' If no loaded extension has this name, the result is Nothing, and so the cast below is
        ' Nothing too.
        pExt = pApp.FindExtensionByName("Generic Districting Extension")
        pDxExt = pExt
        If Not pDxExt Is Nothing Then
            pDxProps = pDxExt
        Else
            MsgBox("The extension is not set properly.", MsgBoxStyle.Information, "GetPlanProperties")
        End If
        ' After showing the message, this returns Nothing when the extension is missing.
        ' ApplyStatistics checks for that case.
        GetPlanProperties = pDxProps

        pDxProps = Nothing
        pDxExt = Nothing
        pExt = Nothing

    End Function


    Public Function GetPlanGeographyLayer(ByRef pApp As IApplication, ByRef pPlanProps As IPlanProperties) As IFeatureLayer

        '//
        '// Given the property of the featurelayer, get the handle of that layer
        '//
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        Dim pFlayer As IFeatureLayer
        Dim pFclass As IFeatureClass
        Dim pDtset As IDataset
        Dim lIndex As Integer
        Dim pLayer As ILayer

        Dim appObj As Object

        On Error GoTo ErrorHandler

        ' If the caller has no application reference, one is obtained through the AppRef COM
        ' object. Because pApp is ByRef, the caller's variable receives it.
        If pApp Is Nothing Then
            appObj = CreateObject("esriFramework.AppRef")
            pApp = CType(appObj, IApplication)
        End If

        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        ' The result stays Nothing when no layer matches or when an error jumps to the handler.
        GetPlanGeographyLayer = Nothing
        For lIndex = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(lIndex)

            ' Only top-level layers are indexed, so layers inside group layers are not examined.
            ' Only feature layers with a feature class are compared.
            If TypeOf pLayer Is IFeatureLayer Then
                pFlayer = pLayer
                pFclass = pFlayer.FeatureClass
                If Not pFclass Is Nothing Then
                    pDtset = pFclass
                    ' The match ignores case, so PRECINCTS and precincts match, and the first
                    ' matching layer wins.
                    If UCase(pDtset.Name) = UCase(pPlanProps.PlanGeogTable) Then
                        GetPlanGeographyLayer = pFlayer
                        Exit For
                    End If
                End If
            End If

        Next lIndex
        ' On success this skips the error message and goes straight to the shared cleanup.
        GoTo cleanup

ErrorHandler:
        MsgBox("Error in GetPlanGeographyLayer. ", MsgBoxStyle.Information, "Plan Geography Layer")

cleanup:
        pDoc = Nothing
        pMap = Nothing
        pFclass = Nothing
        pDtset = Nothing
        pLayer = Nothing
        pFlayer = Nothing

    End Function
End Module
