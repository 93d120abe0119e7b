' Shared state and helpers used by the selection tools. SetAppHome reads the ini file for the
' application home and help path, and GetPlanProperties looks up the districting extension by
' name. SelectFeatures runs an intersects query limited to unlocked units, merges the result into
' the layer's selection and records in m_bSelection whether anything remains selected. Update
' reads that flag to either apply statistics, preview and optionally auto-assign, or clear them,
' and then redraws the selection. GetPlanGeographyLayer finds a map layer by its dataset name.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports esriDistGenUM
Imports esriDistGenPlan
Imports pelvaVan


Module UtilityFunctions

    Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\SelectionTools\UtilityFunctions.bas"
    ''' <summary>
    ''' Set by SelectFeatures and read by Update. It is module-wide, so both sketch tools share it.
    ''' </summary>
    Public m_bSelection As Boolean
    Public g_AppHome As String
    ''' <summary>
    ''' Stays empty until a call to SetAppHome succeeds.
    ''' </summary>
    Public g_sHelpFile As String

    Public Sub SetAppHome()

        Dim pNameValues As String
        Dim sIniFile As String

        sIniFile = My.Application.Info.DirectoryPath & "\aidist.ini"

        ' When the ini file cannot be opened, the message is shown and g_AppHome and g_sHelpFile
        ' keep their previous values.
        If TestIniFile(sIniFile) = False Then
            MsgBox("Unable to open Inifile at " & My.Application.Info.DirectoryPath & "\aidist.ini", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If

        'Changed to use utility function.  All we care about is the AppHome value.
        pNameValues = "PATHNAMES"
        g_AppHome = ReadIniFile(pNameValues, "APP_HOME")
        ' The help path is the APP_HOME value with \help\dxhelp.chm appended.
        g_sHelpFile = g_AppHome & "\help\dxhelp.chm"


    End Sub


    ''' <summary>
    ''' Returns the extension seen through IDxProperties, or Nothing when the lookup by this exact
    ''' name yields Nothing. Callers cast the result to IDxExtension or IExtension, which Option
    ''' Strict Off allows at runtime.
    ''' </summary>
    Public Function GetPlanProperties(ByRef pApp As IApplication) As IDxProperties

        Dim pExtension As IExtension
        Dim pDxProps As IDxProperties
        Dim pDxExtension As IDxExtension

        pExtension = pApp.FindExtensionByName("Generic Districting Extension")
        pDxExtension = pExtension

        'default pointers to zero (nothing)
        pDxProps = Nothing

        If Not pDxExtension Is Nothing Then
            pDxProps = pDxExtension
        End If


        GetPlanProperties = pDxProps

        'release the extension
        pDxProps = Nothing
        pDxExtension = Nothing
        pExtension = Nothing

        Exit Function

    End Function

    Public Sub Update(ByRef pApp As IApplication)
        '06/15/04 added pFeatureLayer and src geography layer code to prevent a random failure of the selection
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pPlanProps As IDxProperties
        Dim pDxExtension As IDxExtension
        Dim pPlan As IPlan
        Dim pFeatureLayer As IFeatureLayer
        Dim pStats As PlanStatistics

        On Error GoTo gotError

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        pPlanProps = GetPlanProperties(pApp)

        pDxExtension = pPlanProps
        pPlan = pDxExtension.Plan

        pFeatureLayer = pPlan.SourceGeography
        pStats = pDxExtension.PlanStatistics

        ' m_bSelection comes from the last SelectFeatures call, so Update must run after it.
        If m_bSelection = True Then

            ' When there is a selection, the plan gets Selection True and StatsUpdated False
            ' before statistics are applied; the else branch sets the opposite pair.
            pPlanProps.StatsUpdated = False
            pPlanProps.Selection = True

            ' SetStatistics returns True unless ApplyStatistics raises. In that case the error
            ' handler below reports the error and nothing is refreshed.
            If SetStatistics(pApp) = False Then
                Exit Sub
            End If


            pStats.CurrPlanProps = pPlan
            If pPlanProps.AutoPreview = True Then
                Call pStats.PreviewSelection()
            End If

            ' Auto-assign gives the selected units to the plan's current district number.
            If pPlanProps.AutoAssign = True Then

                '07/14/2017. Change to use selected districts.
                'call new utility function to use selected districts.
                Assign(pApp, pDxExtension.Plan.CurrentDistrictNumber)

            End If

        Else
            pPlanProps.StatsUpdated = True

            pPlanProps.Selection = False
            pStats.ClearSelection()

        End If

        ' Only the geo-selection drawing phase of the source layer, within the visible extent, is
        ' redrawn instead of the whole view.
        pMxDoc.ActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, pFeatureLayer, pMxDoc.ActiveView.Extent)

        pPlanProps = Nothing
        pDxExtension = Nothing
        pMap = Nothing
        pMxDoc = Nothing
        pPlan = Nothing
        pFeatureLayer = Nothing
        pStats = Nothing

        Exit Sub


' Any failure shows the error number and description, and the partial refresh is skipped.
gotError:
        MsgBox("Error in Update. Error Number: " & Err.Number & ". " & "Description: " & Err.Description, MsgBoxStyle.Information, "Assignment")

    End Sub

    Public Sub Assign(ByRef pApp As IApplication, ByVal iDistrictNumber As Integer)

        Dim pIAssignDistrict As IAssignDistrict


        pIAssignDistrict = New AssignDistrict
        call pIAssignDistrict.Assign(pApp, iDistrictNumber)

        pIAssignDistrict = Nothing

    End Sub

    Private Function SetStatistics(ByRef pApp As IApplication) As Boolean

        Dim pIViewStatistics As IViewStatistics
        Dim bResult As Boolean

        pIViewStatistics = New ViewStatistics
        Call pIViewStatistics.ApplyStatistics(pApp)
        bResult = True

        pIViewStatistics = Nothing

        SetStatistics = bResult

    End Function

    Public Sub SelectFeatures(ByRef pMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication, _
                              ByRef pSelection As IGeometry, _
                              ByRef pLayer As IFeatureLayer, _
                              Optional ByRef Shift As Integer = 0)

        Dim iInitTime As Integer
        Dim iFinalTime As Integer
        Dim pDPProps As IDxProperties
        Dim pExtension As IExtension
        Dim pDxExtension As IDxExtension
        Dim pPlanProps As IPlanProperties

        Dim pSpatialFilter As ISpatialFilter
        Dim pFeatureSelection As IFeatureSelection
        Dim pSelectionEnvironment As ISelectionEnvironment
        Dim iCombMethod As Integer
        Dim pSelectionSet As ISelectionSet

        '02/10/04 Put selected units count code back in
        iInitTime = System.Environment.TickCount

        pLayer.Selectable = True

        pDPProps = GetPlanProperties(pMxApp)
        pExtension = pDPProps
        pDxExtension = pExtension
        pPlanProps = pDxExtension.Plan

        ' all features that intersect the selection geometry are selected

        pSpatialFilter = New SpatialFilter
        pSpatialFilter.Geometry = pSelection
        pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        ' Returned shapes use the sketch's spatial reference.
        pSpatialFilter.OutputSpatialReference("SHAPE") = pSelection.SpatialReference
        ' Only rows whose plan-table LOCK_STATUS is UNLOCKED qualify. With a plan table named
        ' PLAN, the clause reads PLAN.LOCK_STATUS = 'UNLOCKED', so the layer must expose that
        ' table's fields under qualified names.
        pSpatialFilter.WhereClause = pPlanProps.PlanTable & ".LOCK_STATUS = 'UNLOCKED'"
        pSpatialFilter.SubFields = "*"
        pFeatureSelection = pLayer
        pSelectionEnvironment = pMxApp.SelectionEnvironment
        ' Shift = 1 toggles: a hit feature that is already selected is removed, and one that is
        ' not is added. Any other value, including the default 0 that both tools pass, follows the
        ' combination method set in ArcMap's selection environment.
        If Shift = 1 Then
            iCombMethod = esriSelectionResultEnum.esriSelectionResultXOR
        Else
            iCombMethod = pSelectionEnvironment.CombinationMethod
        End If
        pFeatureSelection.CombinationMethod = iCombMethod
        ' False asks for every matching feature, not just the first.
        pFeatureSelection.SelectFeatures(pSpatialFilter, iCombMethod, False)

        '02/10/04 Put selected units count code back in
        pSelectionSet = pFeatureSelection.SelectionSet

        ' The count covers the whole combined selection, so m_bSelection stays True after an add
        ' that hit nothing if earlier features remain selected.
        If pSelectionSet.Count > 0 Then m_bSelection = True Else m_bSelection = False

        'REM to turn off selected units calculation counting timer comment out following line
        iFinalTime = System.Environment.TickCount

        pExtension = Nothing
        pDxExtension = Nothing
        pPlanProps = Nothing
        pSpatialFilter = Nothing
        pFeatureSelection = Nothing
        pSelectionEnvironment = Nothing
        pSelectionSet = Nothing

    End Sub


    Public Function GetPlanGeographyLayer(ByRef pApp As IApplication, ByRef pPlanProps As IPlanProperties) As IFeatureLayer

        On Error GoTo gotError

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatureClass As IFeatureClass
        Dim pDataset As IDataset
        Dim pLayer As ILayer
        Dim pFeatureLayer As IFeatureLayer
        Dim iLayer As Integer

        ' pApp is ByRef, so a caller that passes Nothing gets back the running application
        ' obtained through AppRef.
        If pApp Is Nothing Then
            Dim mxAppRefObj As Object = CreateObject("esriFramework.AppRef")
            pApp = CType(mxAppRefObj, IApplication)
        End If


        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        '2013-07-03 modify to use layers to accomodate ..test.. district table
        '2013-07-18 assuming we will not use ...Plan.. feature class now in a districting layer
        GetPlanGeographyLayer = Nothing
        ' Only top-level layers are scanned. The first feature layer whose dataset name matches
        ' PlanGeogTable, ignoring case, is returned; for example, blocks matches BLOCKS. With no
        ' match, the result stays Nothing.
        For iLayer = 0 To CInt(pMap.LayerCount - 1)
            pLayer = pMap.Layer(iLayer)
            If TypeOf pLayer Is IFeatureLayer Then
                pFeatureLayer = pLayer
                pFeatureClass = pFeatureLayer.FeatureClass
                If Not pFeatureClass Is Nothing Then
                    pDataset = pFeatureClass
                    If UCase(pDataset.Name) = UCase(pPlanProps.PlanGeogTable) Then
                        GetPlanGeographyLayer = pFeatureLayer
                        Exit For
                    End If
                End If
            End If
        Next iLayer

        pMxDoc = Nothing
        pMap = Nothing
        pFeatureClass = Nothing
        pDataset = Nothing
        pLayer = Nothing
        pFeatureLayer = Nothing

        Exit Function

' On error the message is shown, and the function returns whatever was set so far, normally
' Nothing.
gotError:
        MsgBox("Error in GetPlanGeography. Error Number: " & Err.Number & ". " & "Description: " & Err.Description, MsgBoxStyle.Information, "Plan Geography")

    End Function

End Module
