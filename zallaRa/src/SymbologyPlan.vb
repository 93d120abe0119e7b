' Provides the "Symbology..." command that restyles the plan geography layer. OnClick shows the
' plan symbology form modally, passing the extension and the document. If the user confirmed, it
' copies the symbology and fill type from the extension to the layer's plan renderer. It then
' labels districts by the plan's district name field and turns those labels on or off from the
' extension's DistrictLabels setting. Finally, it refreshes the map and the table of contents.
' OnCreate caches the application, its document and the extension that OnClick relies on.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports pelvaVan


<ProgId("SymbologyPlan_NET.SymbologyPlan"), Guid("29920770-27A3-419A-B6EB-9A586322F427")> _
Public Class SymbologyPlan
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Call cleanup code during termination
    ''' </summary>
    '''
    '''
    '''---------------------------------------------------------------------------------------
    Protected Overloads Overrides Sub Finalize()
        ' Clears the stored references before the base finalizer runs.
        Class_Terminate_Renamed()

        MyBase.Finalize()
    End Sub

    '    arcMap.Application - IApplication
    Private m_pApp As IApplication

    '    arcMap.MxDocument - IMxDocument
    Private m_pMxDoc As IMxDocument

    '    DistrictingExtension - IDxExtension
    Private m_pDxExtension As pelvaVan.IDxExtension

    ''' <summary>
    ''' Releases the extension, document and application references in turn.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        'set the hook to nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub

    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Symbology..."
        End Get
    End Property

    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' Needs only a non-null extension with a valid plan; unlike the editing commands, it ignores
    ''' the extension state and the edit session.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ICommand_Enabled = False

            If Not m_pDxExtension Is Nothing Then
                If m_pDxExtension.IsValid Then ICommand_Enabled = True
            End If

        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1023
        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Select the symbology for the Plan Geography"
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Plan symbology"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Plan symbology"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The form stays alive after ShowDialog returns, so GetOk can still be read; Close and
        ' Dispose come only at the end of the click.
        Dim frmPlanSymb As New frmPlanSymbology

        'Set the properties of the symbology form
        frmPlanSymb.SetProperties(m_pDxExtension, m_pMxDoc)

        'Display the symbology form
        frmPlanSymb.ShowDialog()

        'This procedure runs when the user clicks "Ok" in the Symbology form. 
        Dim bOk As Boolean = frmPlanSymb.GetOk
        ' On cancel, every layer change is skipped and only the form cleanup runs.
        If bOk = True Then
            ''Set the symbology of the Plan Geography layer.
            'Cache the District layer.
            Dim pPlan As esriDistGenPlan.IPlan
            pPlan = m_pDxExtension.Plan

            Dim pFeatureLayer As IFeatureLayer
            ' Locates the plan geography layer for the current plan, which the renderer and label
            ' settings are then applied to.
            pFeatureLayer = UtilityFunctions.GetPlanGeographyLayer(m_pApp, pPlan)

            Dim pGeoFeatLayer As IGeoFeatureLayer
            pGeoFeatLayer = pFeatureLayer

            Dim pPlanRender As pelvaVan.IPlanRenderer
            ' The layer's current renderer must implement IPlanRenderer for this cast to succeed.
            pPlanRender = pGeoFeatLayer.Renderer

            ' The plan's symbology is between the form and the plan geography layer.
            ' set labels
            Dim pDxProps As pelvaVan.IDxProperties
            pDxProps = m_pDxExtension

            ' Both values are read from the extension after the dialog has closed, so they reflect
            ' whatever the form left there.
            pPlanRender.SymbologyType = pDxProps.SymbologyType
            pPlanRender.FillType = pDxProps.FillType
            'Hide the Fill, Line and Classification labels. 
            pPlanRender.DisplayLabels = False

            ' Update runs after all three renderer properties are set, so it sees the new type,
            ' fill and label setting together.
            pPlanRender.Update()

            ' Set District Labels
            ' using annotation feature class but setting property of the layer
            Dim pLabelRender As pelvaVan.ILabelRenderer
            pLabelRender = New pelvaVan.LabelRenderer
            Dim pTextSymbol As ITextSymbol
            pTextSymbol = pLabelRender.GetLabelSymbol

            Dim pFClass As IFeatureClass
            pFClass = pFeatureLayer.FeatureClass
            Dim sFld As String
            ' DistrictNameField is a field index, and Field(i).Name turns it into a name; a field
            ' named DISTRICT_NAME, for example, yields the label expression [DISTRICT_NAME].
            sFld = pFClass.Fields.Field(pPlan.Districts.DistrictNameField).Name

            Dim pAnnoLayerPropColl As IAnnotateLayerPropertiesCollection
            pAnnoLayerPropColl = pGeoFeatLayer.AnnotationProperties
            Dim pLabelEngLayerProp As ILabelEngineLayerProperties

            ' Only the first annotation class of the layer is filled in; any further classes keep
            ' their old expression and symbol.
            pAnnoLayerPropColl.QueryItem(0, pLabelEngLayerProp, Nothing, Nothing)
            pLabelEngLayerProp.Expression = "[" & sFld & "]"
            pLabelEngLayerProp.Symbol = pTextSymbol
            Dim pAnnoLayerProps As IAnnotateLayerProperties
            pAnnoLayerProps = pLabelEngLayerProp
            ' The class-level switch is always on, so the layer-level DisplayAnnotation set below
            ' alone decides whether district labels appear.
            pAnnoLayerProps.DisplayAnnotation = True

            If pDxProps.DistrictLabels = True Then
                pGeoFeatLayer.DisplayAnnotation = True
            Else
                pGeoFeatLayer.DisplayAnnotation = False
            End If

            'Refresh the view
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
            m_pMxDoc.UpdateContents()

            ' clean up
            pFClass = Nothing
            pPlanRender = Nothing
            pGeoFeatLayer = Nothing
            pPlan = Nothing
            pFeatureLayer = Nothing

        End If

        ' Runs whether or not the user confirmed, so the form is always closed and disposed.
        frmPlanSymb.Close()
        frmPlanSymb.Dispose()
        frmPlanSymb = Nothing

    End Sub


    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' The document is captured once, at creation, and reused by every later click.
        m_pMxDoc = m_pApp.Document

        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub
End Class
