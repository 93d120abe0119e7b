' Recomputes plan statistics for the selected source-geography features when asked through
' IViewStatistics. ApplyStatistics looks up the districting extension, and only when its
' StatsUpdated flag is False does it call SetStatistics and then set the flag, so repeated calls
' do nothing while the flag stays True. SetStatistics searches the selection set for just the key
' field, clears the statistics object's current selection and writes the cursor into it.
Option Strict Off
Option Explicit On


Imports esriDistGenPlan
Imports pelvaVan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI

<System.Runtime.InteropServices.ProgId("ViewStatistics_NET.ViewStatistics")> _
Public Class ViewStatistics
    Implements IViewStatistics

    Private m_pApp As IApplication
    Private m_pDxProperties As IDxProperties

    Private Sub Class_Terminate_Renamed()

        m_pDxProperties = Nothing
        m_pApp = Nothing

    End Sub
#Region "private_methods"
    Private Sub SetStatistics()

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatSel As IFeatureSelection
        Dim pSelSet As ISelectionSet
        Dim pCursor As ICursor
        Dim pQ As IQueryFilter
        Dim pPlanProps As IPlanProperties
        Dim pPlanStats As PlanStatistics
        Dim pDxExt As IDxExtension

        Dim lOK as Boolean

        pMxDoc = m_pApp.Document
        pMap = pMxDoc.FocusMap

        pDxExt = m_pDxProperties
        pFeatSel = pDxExt.Plan.SourceGeography
        pSelSet = pFeatSel.SelectionSet

        pPlanProps = pDxExt.Plan
        pPlanStats = pDxExt.PlanStatistics

        '// Get the sgkey only values for this selection
        pQ = New QueryFilter
        ' Limiting SubFields to the key field keeps each fetched row to that one value.
        pQ.SubFields = pPlanProps.SGKeyFld
        ' True requests a recycling cursor, so rows are reused and must not be held across
        ' fetches.
        pSelSet.Search(pQ, True, pCursor)
        ' The statistics object receives the plan properties before its selection is cleared and
        ' rewritten.
        pPlanStats.CurrPlanProps = pPlanProps

        pPlanStats.ClearSelection(False)
        lOK = pPlanStats.WriteSelection(pCursor)
        If Not lOK Then
            MsgBox("Error in updating statistics.")
        End If
        If Not pCursor Is Nothing Then
            ' The COM cursor is released at once rather than waiting for garbage collection, which
            ' frees the underlying data-source resources.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        End If
        pCursor = Nothing
        pSelSet = Nothing
        pMap = Nothing
        pMxDoc = Nothing
        pQ = Nothing
        pPlanStats = Nothing
        pDxExt = Nothing
    End Sub
#End Region
    ''' IViewStatistics interface implementation
    Private Sub IViewStatistics_ApplyStatistics(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) Implements IViewStatistics.ApplyStatistics
        ''' OK, this is the only busines that remains after the tool has run.

        m_pApp = pApp
        m_pDxProperties = GetPlanProperties(m_pApp)
        ' No extension was found, and GetPlanProperties has already shown a message.
        If m_pDxProperties Is Nothing Then Exit Sub
        If Not m_pDxProperties.StatsUpdated Then
            SetStatistics()
            m_pDxProperties.StatsUpdated = True
        End If
        m_pDxProperties = Nothing

    End Sub



End Class
