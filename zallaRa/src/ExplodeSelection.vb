' Adds a command that explodes only the features selected in the plan's source geography layer.
' OnClick walks the selection with a cursor and reads each feature's SUM_LEVEL and SG_ID. It
' passes both values to Explode, which asks a shared PlanGeography to insert child features. After
' the loop, the selection is cleared, the edits are saved in one call and the layer is redrawn.
' m_pGeog is the state shared by the two methods; it exists only for the length of one click, so
' Explode depends on being called from inside that loop.
Option Strict Off
Option Explicit On
Imports pelvaVan
Imports elneVo
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<System.Runtime.InteropServices.ProgId("ExplodeSelection_NET.ExplodeSelection")> _
Public Class ExplodeSelection
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Created at the start of OnClick and set to Nothing both on success and in Finally. Explode
    ''' reads it for every feature.
    ''' </summary>
    Private m_pGeog As PlanGeography

    'Class Destructor
    Private Sub Class_Terminate_Renamed()
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property


    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption

        Get
            ICommand_Caption = "Explode Selection"

        End Get
    End Property


    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category

        Get
            ICommand_Category = "Districting Tools"

        End Get
    End Property


    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' The command is enabled only when the extension exists and is valid, an edit session is open,
    ''' and the extension's Selection flag is True. AndAlso keeps IsValid from being called on
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled

        Get
            Dim pMap As IMap
            Dim pDxEdit As IDxEdit
            Dim pDxProperties As IDxProperties

            ' These conversions run before the null test, but converting Nothing gives Nothing, so
            ' they do not throw.
            pDxEdit = m_pDxExtension
            pDxProperties = m_pDxExtension
            ICommand_Enabled = False
            If m_pDxExtension IsNot Nothing AndAlso m_pDxExtension.IsValid Then
                If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                    pMap = m_pMxDoc.FocusMap
                    If pDxProperties.Selection = True Then
                        ICommand_Enabled = True
                    End If
                End If
            End If

            pMap = Nothing
            pDxEdit = Nothing
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID

        Get
            ICommand_HelpContextID = 1033

        End Get
    End Property


    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile

        Get
            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property


    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message

        Get
            ICommand_Message = "Explode the selected features to the next level"

        End Get
    End Property


    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name

        Get
            ICommand_Name = "Explode Selection"

        End Get
    End Property


    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get
            ICommand_Tooltip = "Explode Selection"

        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pPlan As IPlan
        Dim pFLayer As IFeatureLayer
        Dim pFSel As IFeatureSelection
        Dim pSelSet As ISelectionSet
        Dim pCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pDxEdit As IDxEdit
        Dim sSumLevel As String
        Dim sSgId As String

        Try
            pPlan = m_pDxExtension.Plan
            pFLayer = pPlan.SourceGeography
            pFSel = pFLayer
            pSelSet = pFSel.SelectionSet

            ' A Nothing filter returns every selected row. Recycling set to False gives a separate
            ' feature object on each NextFeature call.
            pSelSet.Search(Nothing, False, pCursor)

            ' This must exist before the loop because Explode calls InsertChildFeatures on it.
            m_pGeog = New PlanGeography
            pFeat = pCursor.NextFeature
            Do Until pFeat Is Nothing
                ' FindField returns -1 for a missing field, and Value(-1) throws, as does a null
                ' that cannot become a String. Either case jumps to the outer Catch, which skips
                ' clearing the selection and saving.
                sSumLevel = pFeat.Value(pFeat.Fields.FindField("SUM_LEVEL"))
                sSgId = pFeat.Value(pFeat.Fields.FindField("SG_ID"))

                Call Explode(sSumLevel, sSgId)

                pFeat = pCursor.NextFeature
            Loop
            ' Clearing the selection before the redraws lets the selection-phase refresh below
            ' remove the old highlight.
            m_pMxDoc.FocusMap.ClearSelection()

            pDxEdit = m_pDxExtension
            ' One save after the loop covers the inserts from every Explode call, instead of
            ' saving once per feature.
            pDxEdit.SaveEdits(True)
            pDxEdit = Nothing

            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, pFLayer, Nothing)
            ' Limits the selection-phase repaint to the layer's area of interest.
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, pFLayer, pFLayer.AreaOfInterest)

            m_pGeog = Nothing
            ' Setting the variable to Nothing right after the release makes the check in Finally
            ' skip it, so the COM object is not released a second time.
            If Not pCursor Is Nothing Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
        Catch ex As Exception
            ' Any failure in the loop, the save or the refresh is reported with this fixed text.
            ' The exception's own message is not shown.
            MsgBox("ExplodeSelection Error")
        Finally
            m_pGeog = Nothing
            If Not pCursor Is Nothing Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
        End Try
    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub
    ''' <summary>
    ''' Inserts child features for one parent through m_pGeog. An empty string in either argument
    ''' skips the insert: ("12", "") does nothing, while ("12", "345") calls InsertChildFeatures(12,
    ''' 345). Text that CInt cannot convert, or a Nothing m_pGeog, lands in the local Catch. That
    ''' handler shows the message and returns, so the caller's loop moves on to the next feature.
    ''' </summary>
    Private Sub Explode(ByVal sSumLevel As String, ByVal sSgId As String)
        Dim pFilter As ISpatialFilter
        Dim pDispTable As IDisplayTable

        Try
            If sSumLevel <> "" And sSgId <> "" Then
                Call m_pGeog.InsertChildFeatures(CInt(sSumLevel), CInt(sSgId))
            End If

            pFilter = Nothing
            pDispTable = Nothing
        Catch ex As Exception
            ' In VB.NET, entering Catch fills Err from the exception, so the message box shows
            ' that exception's message under the command's title.
            MsgBox(Err.Description, , "Explode Selection")
        End Try
    End Sub

End Class
