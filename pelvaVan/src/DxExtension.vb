' Implements an ArcMap extension that manages one districting plan per document. It hooks
' document, map and page layout events, and exposes plan, workspace, statistics, editing and label
' settings through its interfaces. Opening a document reads the plan definition and stops if
' another ArcMap session has the same plan workspace open. It then resolves the workspace, the map
' named Layers, the plan and source geography layers, renderers and a statistics object. Editing
' keeps paired stacks of new and old district sets, plus a _BACKUP copy of the plan table, so
' edits can be undone, redone or discarded. Map changes re-check that the required layers and
' tables are still present, and the resulting valid flag gates most event handlers.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.esriSystem
Imports elneVo
Imports elneVo.PlanManager
Imports esriDistGenPlan
Imports System.Environment
''' <summary>
''' DxExtension class handles the creation of the custom extension for Districting. 
''' </summary>
<Guid("208FE871-9B19-460d-9754-93373B8E9117"), ProgId("DxExtension_NET.DxExtension")> _
   Public Class DxExtension
    Implements IExtension, IExtensionConfig, IPersistVariant, IDxExtension, IDxProperties, IDxEdit, IDxCensusLabels
    ''' <summary>
    ''' Host application received in Startup. It is also used to look up the plan geography layer,
    ''' set the window caption and shut the application down when a plan is open twice.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Document of the host application, set in Startup. Most handlers use it to reach the active
    ''' view, the page layout and the document's maps.
    ''' </summary>
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' The map whose name equals MAP_ELEMENT_NAME, as chosen by SetMaps. Backups and validity
    ''' checks read its layers and standalone tables through casts of this same object.
    ''' </summary>
    Private m_pLayers As IMap
    ''' <summary>
    ''' Assigning one of these WithEvents fields attaches its handlers, and setting it to Nothing
    ''' detaches them. Document events are wired in Startup; map and layout events are wired after
    ''' SetMaps in OpenDocument and CompletePlan.
    ''' </summary>
    Private WithEvents m_pDocumentEvents As MxDocument
    Private WithEvents m_pMapEvents As ESRI.ArcGIS.Carto.Map
    Private WithEvents m_pLayoutEvents As ESRI.ArcGIS.Carto.PageLayout
    Private WithEvents m_docEvents As IDocumentEvents_Event
    Private WithEvents m_pageEvents As ESRI.ArcGIS.Carto.Page
    ''' <summary>
    ''' True while the document holds a usable plan. It gates the close, context menu, map and
    ''' layout handlers, and it blocks disabling the extension. It is set by OpenDocument and
    ''' ValidatePlan and cleared by NewDocument, failed opens and CheckPlanValidity.
    ''' </summary>
    Private m_bValidPlan As Boolean
    Private m_pPlan As IPlan
    ''' <summary>
    ''' The same Plan object as m_pPlan, seen through IPlanProperties. OpenDocument and NewDocument
    ''' assign it right after creating the plan, so both fields refer to one object.
    ''' </summary>
    Private m_pPlanProps As IPlanProperties
    ''' <summary>
    ''' Plan workspace opened by SetWorkspace. Backup tables are created, opened and deleted here,
    ''' and PageSizeChanged opens the statistics table from it.
    ''' </summary>
    Private m_pFeatureWS As IFeatureWorkspace
    ''' <summary>
    ''' Holds the active plan; GetCurrentDistricts reads m_pPlan back from it.
    ''' </summary>
    Private m_pPW As PlanWorkspace
    ''' <summary>
    ''' Created in OpenDocument. Its transaction log backs undo and redo, so each UndoTransaction or
    ''' RedoTransaction call must stay paired with a pop from the district stacks.
    ''' </summary>
    Private m_pPlanStat As PlanStatistics
    Private m_pDxPrivileges As DxPrivileges
    Private m_bAutoAssign As Boolean
    Private m_bAutoPreview As Boolean
    Private m_bStatsUpdated As Boolean
    ''' <summary>
    ''' Symbology and fill type are the only settings persisted with the document by Save and Load.
    ''' UpdatePlanRenderer and SetSymbology copy them onto the plan renderer.
    ''' </summary>
    Private m_iSymbologyType As Integer
    Private m_iFillType As Integer
    Private m_bDistrictLabels As Boolean
    Private m_bSelection As Boolean
    Private m_bUseWizard As Boolean
    Private m_bDisplayLabels As Boolean
    Private m_bDisplayFieldNames As Boolean
    Private m_colAvailableFields As ArrayList
    Private m_colSelectedFields As ArrayList
    Private m_sLayerName As String
    ''' <summary>
    ''' When True, StartEditing and SaveEdits rebuild the stacks and take a new backup. The value is
    ''' also mirrored onto the statistics object's EnableTransactions.
    ''' </summary>
    Private m_bEnableUndoRedo As Boolean
    ''' <summary>
    ''' Recomputed from the undo stack depth after each Undo and Redo, and cleared when edits are
    ''' saved at close.
    ''' </summary>
    Private m_bHasEdits As Boolean
    ''' <summary>
    ''' Only the EditState setter reacts to changes of this value. StartEditing and
    ''' BeforeCloseDocument write the field directly.
    ''' </summary>
    Private m_eEditState As esriDxEditState
    ''' <summary>
    ''' Four parallel stacks. Index k of a New stack and index k of its Old partner describe one
    ''' edit, the districts after and before it. They are Nothing outside editing sessions and are
    ''' replaced by fresh lists in EnableUndoRedo and SaveEdits.
    ''' </summary>
    Private m_colDxNewEditStack As ArrayList
    Private m_colDxOldEditStack As ArrayList
    Private m_colDxNewRedoStack As ArrayList
    Private m_colDxOldRedoStack As ArrayList
    ''' <summary>
    ''' District shapes captured when undo is set up. SaveEdits(False) writes these shapes back to
    ''' discard a session.
    ''' </summary>
    Private m_pDxInitialDistricts As IDxDistricts
    Private m_sCategory As String
    Private m_bHelpVisible As Boolean
    Private m_bRegistryModified As Boolean
    ''' <summary>
    ''' Workspace path of the plan open in this session. Other sessions read it through IDxEdit's
    ''' sibling IDxExtension.PGDBFile in IsPlanOpen. It is empty until an open succeeds and is
    ''' cleared when the document closes.
    ''' </summary>
    Private m_sPGDBFile As String
    Private m_pSAFormProperties As _ISAFormProperties
    Private m_pSGFormProperties As _ISGFormProperties
    Private m_iPlanCount As Integer
    Private m_bOpenDocument As Boolean
    ''' <summary>
    ''' State reported to the host. Most handlers return at once unless it is esriESEnabled, and
    ''' OpenDocument forces it to enabled.
    ''' </summary>
    Private m_ExtState As esriExtensionState

    Private m_ActionEnum As dxPlanAction 'Plan action enumerator
    ''' <summary>
    ''' PlanSetup clears this flag before deleting layers itself, and OpenDocument sets it just
    ''' before PlanSetup runs.
    ''' </summary>
    Private bdeletedLayersNotify As Boolean 'flag which Tells labeler not to gets a list of all layers in case a non-feature layer was deleted

    ''' <summary>
    ''' Cached plan geography layer. Most methods fill it through GetPlanGeographyLayer when it is
    ''' Nothing, while ItemAdded and SetSymbology always fetch it again.
    ''' </summary>
    Private m_pPlanGeographyLayer As IFeatureLayer

    ''' <summary>
    ''' Element names matched on the page in PageSizeChanged. Rebuilt elements get the same names
    ''' back, so the next resize finds them again. MAP_ELEMENT_NAME is also the map name SetMaps
    ''' looks for.
    ''' </summary>
    Const TITLE_ELEMENT_NAME = "DX_PLAN_TITLE"
    Const MAP_ELEMENT_NAME = "Layers"
    Const TABLE_ELEMENT_NAME = "DX_PLANSTATS_ELEMENT"
    Const CHART_ELEMENT_NAME = "DX_PLANCHART_ELEMENT"
#Region " Error handling variables "
    Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source90\DistrictingExtension\DxExtension.cls"
#End Region
#Region "Universal Registry"

    ''' <summary>
    ''' COM registration entry point. It receives the class registry key and adds the class to the
    ''' ArcMap extension component category, which is how ArcMap finds and loads it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Register and Unregister to the Extension Category Id
        MxExtension.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Removes the class from the same component category when it is unregistered.
        MxExtension.Unregister(regKey)
    End Sub

#End Region
    ''' <summary>
    ''' Sets every setting to its default before the host calls Startup, and leaves the undo stacks
    ''' Nothing until editing starts. An exception only shows a message. Construction still
    ''' completes, and fields after the failing step keep their type defaults.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' init properties  
        Try
            m_bAutoAssign = False
            m_bAutoPreview = True
            m_bStatsUpdated = True
            m_iSymbologyType = SYMBOLOGY_DROPLINE
            m_iFillType = 0 'district number
            m_bDistrictLabels = True
            m_bSelection = False
            m_sCategory = "District"
            m_bDisplayLabels = False
            m_bDisplayFieldNames = False
            m_colAvailableFields = New ArrayList
            m_colSelectedFields = New ArrayList
            m_sLayerName = ""
            m_colDxNewEditStack = Nothing
            m_colDxOldEditStack = Nothing
            m_colDxNewRedoStack = Nothing
            m_colDxOldRedoStack = Nothing
            m_pDxInitialDistricts = Nothing
            m_eEditState = esriDxEditState.esriDxStateNotEditing
            m_bHasEdits = False
            m_bEnableUndoRedo = True
            m_pPlan = Nothing
            m_pFeatureWS = Nothing
            m_pPW = Nothing
            m_pPlanStat = Nothing
            m_pDxPrivileges = Nothing
            m_pSAFormProperties = Nothing
            m_pSGFormProperties = Nothing
            m_pPlanProps = Nothing
            m_bUseWizard = True
            m_pLayers = Nothing
            m_bHelpVisible = False
            m_bRegistryModified = False
            m_iPlanCount = 0
            m_bOpenDocument = False
            ' Runs after all fields are set, so a failure here or in cleanUpGXcacheFiles leaves
            ' the settings above intact.
            elneVo.InitMain.Initialize()
            Call cleanUpGXcacheFiles()
        Catch ex As Exception
            MsgBox("Error in Class_Initialize. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Initialize Extension")
        End Try
    End Sub
    ''' <summary>
    ''' COM creation needs this public parameterless constructor. All defaults come from
    ''' Class_Initialize_Renamed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Releases plan, workspace, form and layer references. Clearing the WithEvents fields also
    ''' detaches the document, map and layout handlers.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Try
            'Object references, component shutdown, ect.
            m_pPW = Nothing
            m_pPlanStat = Nothing
            m_pDxPrivileges = Nothing
            m_pFeatureWS = Nothing
            m_pPlanProps = Nothing
            m_pLayers = Nothing
            m_colAvailableFields = Nothing
            m_colSelectedFields = Nothing
            m_colDxNewEditStack = Nothing
            m_colDxOldEditStack = Nothing
            m_colDxNewRedoStack = Nothing
            m_colDxOldRedoStack = Nothing
            m_pDxInitialDistricts = Nothing
            m_pSAFormProperties = Nothing
            m_pSGFormProperties = Nothing

            ' Setting WithEvents fields to Nothing unhooks their event handlers before the
            ' document and application references go.
            m_pLayoutEvents = Nothing
            m_pDocumentEvents = Nothing
            m_pMapEvents = Nothing
            m_pMxDoc = Nothing
            m_pApp = Nothing
            m_pPlanGeographyLayer = Nothing
        Catch ex As Exception
            MsgBox("Error in Class_Terminate. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Terminate Extension")
        End Try
    End Sub


    ''' <summary>
    ''' These IDxCensusLabels members hand out the stored ArrayList objects themselves, so a caller
    ''' that changes a returned list changes the extension's state.
    ''' </summary>
    Private Property AvailableFields() As System.Collections.ArrayList Implements IDxCensusLabels.AvailableFields
        Get
            Return m_colAvailableFields
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            m_colAvailableFields = Value
        End Set
    End Property

    Private Property DisplayFieldNames() As Boolean Implements IDxCensusLabels.DisplayFieldNames
        Get
            Return m_bDisplayFieldNames
        End Get
        Set(ByVal Value As Boolean)
            m_bDisplayFieldNames = Value
        End Set
    End Property

    Private Property IDxCensusLabels_DisplayLabels() As Boolean Implements IDxCensusLabels.DisplayLabels
        Get
            Return m_bDisplayLabels
        End Get
        Set(ByVal Value As Boolean)
            m_bDisplayLabels = Value
        End Set
    End Property

    Private Property LayerName() As String Implements IDxCensusLabels.LayerName
        Get
            Return m_sLayerName
        End Get
        Set(ByVal Value As String)
            m_sLayerName = Value
        End Set
    End Property

    Private Property SelectedFields() As System.Collections.ArrayList Implements IDxCensusLabels.SelectedFields
        Get
            Return m_colSelectedFields
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            m_colSelectedFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting any editing state just stores it. Setting the not-editing state also clears the map
    ''' selection and discards all four stacks and the initial snapshot.
    ''' </summary>
    Private Property EditState() As esriDxEditState Implements IDxEdit.EditState
        Get

            Return m_eEditState
        End Get
        Set(ByVal vNewValue As esriDxEditState)
            Try
                m_eEditState = vNewValue

                'set up undo/redo if necessary
                If m_eEditState = esriDxEditState.esriDxStateNotEditing Then
                    'clear the selection on the map so features aren't highlighted
                    'as selected after editing stops.
                    m_pMxDoc.FocusMap.ClearSelection()
                    ' After this, HasUndo and HasRedo have no lists to count until StartEditing or
                    ' EnableUndoRedo creates them again.
                    m_colDxNewEditStack = Nothing
                    m_colDxOldEditStack = Nothing
                    m_colDxNewRedoStack = Nothing
                    m_colDxOldRedoStack = Nothing
                    m_pDxInitialDistricts = Nothing
                End If
            Catch ex As Exception
                MsgBox("Error in IDxEdit_EditState. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Edit State")
            End Try
        End Set
    End Property
     
    ''' <summary>
    ''' Setting this to either value also switches statistics transactions and rebuilds the stacks,
    ''' snapshot and backup through EnableUndoRedo. It relies on m_pPlanStat, which exists only
    ''' after OpenDocument.
    ''' </summary>
    Private Property IDxEdit_EnableUndoRedo() As Boolean Implements IDxEdit.EnableUndoRedo
        Get
            Return m_bEnableUndoRedo
        End Get
        Set(ByVal vNewValue As Boolean)
            Try

                m_bEnableUndoRedo = vNewValue
                ' The statistics object must record transactions for UndoTransaction and
                ' RedoTransaction to have anything to replay.
                m_pPlanStat.EnableTransactions = m_bEnableUndoRedo
                'set up undo/redo if necessary
                EnableUndoRedo()
            Catch ex As Exception
                MsgBox("Error in IDxEdit_EnableUndoRedo. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Enable Undo Redo")
            End Try
        End Set
    End Property
     
    ''' <summary>
    ''' Read and cleared by BeforeCloseDocument to decide whether to ask about saving.
    ''' </summary>
    Private Property HasEdits() As Boolean Implements IDxEdit.HasEdits
        Get 
            Return m_bHasEdits
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bHasEdits = vNewValue
        End Set
    End Property
   
    ''' <summary>
    ''' True when at least one undone edit is waiting. The redo stack exists only during an editing
    ''' session with undo enabled.
    ''' </summary>
    Private ReadOnly Property HasRedo() As Boolean Implements IDxEdit.HasRedo
        Get 
            If m_colDxNewRedoStack.Count > 0 Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property
 
    ''' <summary>
    ''' True when at least one edit can be undone. Undo needs this, since it reads the top item
    ''' without checking.
    ''' </summary>
    Private ReadOnly Property HasUndo() As Boolean Implements IDxEdit.HasUndo
        Get 
            If m_colDxNewEditStack.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
 
    Private ReadOnly Property DxPrivileges() As DxPrivileges Implements IDxExtension.DxPrivileges
        Get 
            Return m_pDxPrivileges
        End Get
    End Property
 
    ''' <summary>
    ''' Getter and setter work on the raw plan field only; m_pPlanProps is not updated here.
    ''' </summary>
    Private Property Plan() As IPlan Implements IDxExtension.Plan
        Get 
            Return m_pPlan
        End Get
        Set(ByVal vNewValue As IPlan)
            m_pPlan = vNewValue
        End Set
    End Property
 
    Private Property PlanStatistics() As PlanStatistics Implements IDxExtension.PlanStatistics
        Get 
            Return m_pPlanStat
        End Get
        Set(ByVal vNewValue As PlanStatistics)
            m_pPlanStat = vNewValue
        End Set
    End Property


    Private Property PlanWorkspace() As PlanWorkspace Implements IDxExtension.PlanWorkspace
        Get 
            Return m_pPW
        End Get
        Set(ByVal vNewValue As PlanWorkspace)
            m_pPW = vNewValue
        End Set
    End Property


    Private Property IsValid() As Boolean Implements IDxExtension.IsValid
        Get 
            Return m_bValidPlan
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bValidPlan = vNewValue
        End Set
    End Property
 

    Private ReadOnly Property OverviewFrame() As IMap Implements IDxExtension.OverviewFrame
        Get 
        End Get
    End Property
 
    ''' <summary>
    ''' IsPlanOpen in other sessions compares this value with the path they are opening, ignoring
    ''' case.
    ''' </summary>
    Private Property PGDBFile() As String Implements IDxExtension.PGDBFile
        Get 
            Return m_sPGDBFile
        End Get
        Set(ByVal vNewValue As String)
            m_sPGDBFile = vNewValue
        End Set
    End Property

    Private Property SAFormProperties() As _ISAFormProperties Implements IDxExtension.SAFormProperties
        Get 
            Return m_pSAFormProperties
        End Get
        Set(ByVal vNewValue As _ISAFormProperties)
            m_pSAFormProperties = vNewValue
        End Set
    End Property

    Private Property SGFormProperties() As _ISGFormProperties Implements IDxExtension.SGFormProperties
        Get 
            Return m_pSGFormProperties
        End Get
        Set(ByVal vNewValue As _ISGFormProperties)
            m_pSGFormProperties = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as IFeatureWorkspace, so a workspace that does not implement that
    ''' interface fails the assignment.
    ''' </summary>
    Private Property Workspace() As IWorkspace Implements IDxExtension.Workspace
        Get 
            Return m_pFeatureWS
        End Get
        Set(ByVal vNewValue As IWorkspace)
            m_pFeatureWS = vNewValue
        End Set
    End Property

    Private Property AutoAssign() As Boolean Implements IDxProperties.AutoAssign
        Get 
            Return m_bAutoAssign
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bAutoAssign = vNewValue
        End Set
    End Property
     
    Private Property AutoPreview() As Boolean Implements IDxProperties.AutoPreview
        Get
            Return m_bAutoPreview
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bAutoPreview = vNewValue
        End Set
    End Property

    Private Property DistrictLabels() As Boolean Implements IDxProperties.DistrictLabels
        Get 
            Return m_bDistrictLabels
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bDistrictLabels = vNewValue
        End Set
    End Property
 
    Private Property FillType() As Integer Implements IDxProperties.FillType
        Get 
            Return m_iFillType
        End Get
        Set(ByVal vNewValue As Integer)
            m_iFillType = vNewValue
        End Set
    End Property
 
    Private Property Selection() As Boolean Implements IDxProperties.Selection
        Get 

            Return m_bSelection
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bSelection = vNewValue
        End Set
    End Property
 
 
    Private Property StatsUpdated() As Boolean Implements IDxProperties.StatsUpdated
        Get 
            Return m_bStatsUpdated
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bStatsUpdated = vNewValue
        End Set
    End Property
     
    ''' <summary>
    ''' Only stored here. The renderer picks it up the next time UpdatePlanRenderer or SetSymbology
    ''' runs, and Save persists it.
    ''' </summary>
    Private Property SymbologyType() As Integer Implements IDxProperties.SymbologyType
        Get 
            Return m_iSymbologyType
        End Get
        Set(ByVal vNewValue As Integer)
            m_iSymbologyType = vNewValue
        End Set
    End Property

    Private Property UseWizard() As Boolean Implements IDxProperties.UseWizard
        Get 
            Return m_bUseWizard
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bUseWizard = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' IsPlanOpen finds this extension in other sessions by exactly this string, so the two must
    ''' stay identical.
    ''' </summary>
    Private ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Generic Districting Extension"
        End Get
    End Property

    ''' <summary>
    ''' The host passes its application; the document handlers are hooked to its document here.
    ''' </summary>
    Private Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        ' Assigning m_pDocumentEvents attaches the document handlers. No open, close or context
        ' menu event reaches this class before Startup has run.
        m_pApp = initializationData
        m_pMxDoc = m_pApp.Document
        m_pDocumentEvents = m_pMxDoc
    End Sub

    Private ReadOnly Property Description() As String Implements IExtensionConfig.Description
        Get
            Return "An ESRI Solution based Add-on."
        End Get
    End Property

    Private ReadOnly Property ProductName() As String Implements IExtensionConfig.ProductName
        Get
            Return "Districting"
        End Get
    End Property

    ''' <summary>
    ''' Refuses to disable while a plan is valid. A disable request with m_bValidPlan True shows a
    ''' message and stores the enabled state instead. Every other request is stored as given.
    ''' </summary>
    Private Property State() As esriExtensionState Implements IExtensionConfig.State
        Get
            Return m_ExtState
        End Get
        Set(ByVal vNewValue As esriExtensionState)
            ' Only a disable request is checked; enabling always succeeds.
            If vNewValue = esriExtensionState.esriESDisabled Then
                If m_bValidPlan = True Then
                    MsgBox("The Districting Add-on cannot be turned off because " & _
                           "there is a Districting Plan open in ArcMap.", MsgBoxStyle.Information, "Districting Add-on")
                    m_ExtState = esriExtensionState.esriESEnabled
                Else
                    m_ExtState = vNewValue
                End If
            Else
                m_ExtState = vNewValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' Identifies this extension's persisted stream to the host. The UID value is the ProgID
    ''' declared on the class.
    ''' </summary>
    Private ReadOnly Property ID() As UID Implements IPersistVariant.ID
        Get
            Dim pUID As UID
            pUID = New UID
            pUID.Value = "DxExtension_NET.DxExtension"
            ID = pUID
            pUID = Nothing
        End Get
    End Property

    Private Sub AbortEdit() Implements IDxEdit.AbortEdit

    End Sub

    ''' <summary>
    ''' Pushes one edit onto both undo stacks as a pair and discards any pending redo steps. For
    ''' example, two edits then one undo leaves one undo and one redo; a third edit then leaves two
    ''' undo entries and no redo. The stacks must exist, so undo has to be enabled.
    ''' </summary>
    Private Sub AddEdit(ByRef pNewDistricts As IDxDistricts, ByRef pOldDistricts As IDxDistricts) Implements IDxEdit.AddEdit
         
        m_colDxNewEditStack.Add(pNewDistricts)
        m_colDxOldEditStack.Add(pOldDistricts)

        'clear our redo stack to keep undo and redo in sync
        m_colDxNewRedoStack = New ArrayList
        m_colDxOldRedoStack = New ArrayList
         
    End Sub

    ''' <summary>
    ''' Ends a session by removing the plan table backup taken at its start.
    ''' </summary>
    Private Sub CleanUpEditing() Implements IDxEdit.CleanUpEditing
        DeletePlanBackUpTable()
    End Sub
    ''' <summary>
    ''' Replays the statistics transaction, moves the top pair from the redo stacks onto the undo
    ''' stacks, then clears the old shapes and writes the new ones. An empty redo stack makes the
    ''' index -1 throw, so HasRedo should be checked first.
    ''' </summary>
    Private Sub Redo() Implements IDxEdit.Redo
        m_pPlanStat.RedoTransaction()
        Dim pNewDistricts As IDxDistricts
        Dim pOldDistricts As IDxDistricts
        ' The top of each stack is its last element. Both stacks must have the same length for the
        ' two items to belong to one edit.
        pNewDistricts = m_colDxNewRedoStack.Item(m_colDxNewRedoStack.Count - 1)
        pOldDistricts = m_colDxOldRedoStack.Item(m_colDxOldRedoStack.Count - 1)

        m_colDxNewEditStack.Add(pNewDistricts)
        m_colDxOldEditStack.Add(pOldDistricts)

        'pop the districts off the stack
        m_colDxNewRedoStack.Remove(m_colDxNewRedoStack.Item(m_colDxNewRedoStack.Count - 1))
        m_colDxOldRedoStack.Remove(m_colDxOldRedoStack.Item(m_colDxOldRedoStack.Count - 1))

        ' The new districts are written and the old ones cleared, the reverse of the argument
        ' order Undo uses.
        SetCurrentDistricts(pNewDistricts, pOldDistricts)

        'set the edit flags
        If m_colDxNewEditStack.Count = 0 Then
            m_bHasEdits = False
        Else
            m_bHasEdits = True
        End If
    End Sub
    Private Sub IDxEdit_SaveEdits(ByVal bSave As Boolean) Implements IDxEdit.SaveEdits
        SaveEdits(bSave)
      
    End Sub

    ''' <summary>
    ''' Builds the stacks, the initial snapshot and a fresh backup before the editing state is
    ''' flagged, so AddEdit and Undo have lists to use. With undo disabled the stacks stay Nothing.
    ''' </summary>
    Private Sub StartEditing() Implements IDxEdit.StartEditing
        If m_bEnableUndoRedo Then
            EnableUndoRedo()
        End If
        m_eEditState = esriDxEditState.esriDxStateEditing
    End Sub

    ''' <summary>
    ''' Resets all four stacks, then snapshots the current district shapes as the baseline for
    ''' discarding. The snapshot is taken before any edit is recorded. It then copies the plan table
    ''' to its _BACKUP table. A failed backup only shows a message; the stacks are still set up.
    ''' </summary>
    Private Sub EnableUndoRedo()

        m_colDxNewEditStack = New ArrayList
        m_colDxOldEditStack = New ArrayList
        m_colDxNewRedoStack = New ArrayList
        m_colDxOldRedoStack = New ArrayList
        'set up initial districts for potential undo's 
        m_pDxInitialDistricts = GetCurrentDistricts()
         
        If BackupPlanTable() Then
            'backup table is successfully made
        Else
            MsgBox("Error making a backup for the plan table.", MsgBoxStyle.Information, "Start Editing")
        End If
    End Sub

    'Added backup plan table for every start of editing
    Private Function BackupPlanTable() As Boolean
        ' Finds the standalone table in the plan map whose dataset name matches the plan table,
        ' ignoring case. It clones that table's schema into a backup table in the plan workspace
        ' and copies its rows. The result is True once the copy step has been called. Each path
        ' where the table or the backup is missing shows a message and returns False.
        Dim pSrcTable As ITable = Nothing
        Dim pTable As ITable
        Dim pDesTable As ITable
        Dim pDS As IDataset
        Dim sName As String
        Dim pStlaloneTableCol As IStandaloneTableCollection
        Dim pStandaloneTable As IStandaloneTable
        ' The plan map is read through its standalone table collection interface.
        pStlaloneTableCol = m_pLayers
        BackupPlanTable = False
        Try
            'Look for the right table
            If pStlaloneTableCol.StandaloneTableCount > 0 Then
                Dim i As Integer
                For i = 0 To pStlaloneTableCol.StandaloneTableCount - 1
                    pStandaloneTable = pStlaloneTableCol.StandaloneTable(i)
                    pTable = pStandaloneTable.Table
                    pDS = pTable
                    If UCase(pDS.Name) = UCase(m_pPlanProps.PlanTable) Then
                        'plan table found
                        pSrcTable = pTable
                        Exit For
                    End If
                Next i
                If Not pSrcTable Is Nothing Then
                    ' For a plan table named PLAN the backup is PLAN_BACKUP. RowBackPlanTable and
                    ' DeletePlanBackUpTable build the same name, so the suffix must match in all
                    ' three places.
                    sName = m_pPlanProps.PlanTable & "_BACKUP"
                    pDesTable = CreateBackupTable(sName, m_pFeatureWS, pSrcTable)
                    If Not pDesTable Is Nothing Then
                        CopyTableValues(pSrcTable, pDesTable)
                        BackupPlanTable = True
                    Else
                        MsgBox("backup table is nothing")
                    End If
                Else
                    MsgBox("Plan table not found")
                End If
            Else
                MsgBox("No plan table found in ArcMap.", MsgBoxStyle.Information, "Start Editing")
            End If
        Catch ex As Exception
            MsgBox("Error in BackupPlanTable.", MsgBoxStyle.Information, "Backup Plan Table")
        End Try
    End Function

    'makes a copy of the plan table to act as a backup of the table
    Private Function CreateBackupTable(ByVal sName As String, ByRef pFeatWorkspace As IFeatureWorkspace, ByRef pSrcTable As ITable) As ITable
        ' Drops any earlier backup, then builds a field collection holding a clone of each source
        ' field. It creates a table from that collection, with the source schema and no rows, and
        ' returns Nothing if creation throws. The deletion removes the backup named after the
        ' current plan table, so it only covers sName when the caller passes that name, as
        ' BackupPlanTable does.
        Try
            Dim pFields As IFields
            Dim pFieldsEdit As IFieldsEdit
            Dim n As Integer
            Dim pCloneField As IClone
            Dim pClone As IClone
            Dim pField As IField
            If BackupTableExists(pFeatWorkspace, sName) Then
                DeletePlanBackUpTable()
            End If
            pFields = New Fields
            pFieldsEdit = pFields
            ' The field count is set in advance so each clone can be placed at the same index as
            ' its source field.
            pFieldsEdit.FieldCount = pSrcTable.Fields.FieldCount
            'set up the fields that relate ot the fields in the destination table
            For n = 0 To pSrcTable.Fields.FieldCount - 1
                'set the new fields from cloning the fields in the previous image
                'This prevents geodatabase syncing problems
                pCloneField = pSrcTable.Fields.Field(n)
                pClone = pCloneField.Clone
                pField = pClone
                pFieldsEdit.Field(n) = pField
            Next n

            ' Nothing for both class IDs and an empty configuration keyword create a plain table
            ' with default storage.
            CreateBackupTable = pFeatWorkspace.CreateTable(sName, pFields, Nothing, Nothing, "")
        Catch ex As Exception
            MsgBox("Error in CreateBackupTable.", MsgBoxStyle.Information, "Create Backup Table")
        End Try
    End Function

    'Checks the workspace for a existing backup table named sTableName
    Private Function BackupTableExists(ByRef pWorkspace As IWorkspace, ByRef sTableName As String) As Boolean
        ' Walks the names of table datasets in the workspace and stops at the first that matches,
        ' ignoring case. Only tables are listed, so a feature class with that name is not
        ' reported.
        Dim pDSName As IDatasetName
        Dim pEnumDSName As IEnumDatasetName
        Dim pDS As IDataset
        BackupTableExists = False
        pEnumDSName = pWorkspace.DatasetNames(esriDatasetType.esriDTTable)
        pDSName = pEnumDSName.Next
        Do Until pDSName Is Nothing
            If UCase(pDSName.Name) = UCase(sTableName) Then
                BackupTableExists = True
                Exit Do
            End If
            pDSName = pEnumDSName.Next
        Loop
        pDSName = Nothing
        pEnumDSName = Nothing
        pDS = Nothing
    End Function

    ''' <summary>
    ''' Rolls back the statistics transaction, moves the top pair onto the redo stacks, then clears
    ''' the post-edit shapes and writes the pre-edit ones. An empty undo stack makes the index -1
    ''' throw, so HasUndo should be checked first.
    ''' </summary>
    Private Sub Undo() Implements IDxEdit.Undo
        Dim bUndo As Boolean
        bUndo = m_pPlanStat.UndoTransaction()
        Dim pNewDistricts As IDxDistricts
        Dim pOldDistricts As IDxDistricts

        pNewDistricts = m_colDxNewEditStack.Item(m_colDxNewEditStack.Count - 1)
        pOldDistricts = m_colDxOldEditStack.Item(m_colDxOldEditStack.Count - 1)

        'need to add the districts to the redo stack
        m_colDxNewRedoStack.Add(pNewDistricts)
        m_colDxOldRedoStack.Add(pOldDistricts)

        'remove our edit from the edit stack
        m_colDxNewEditStack.Remove(m_colDxNewEditStack.Item(m_colDxNewEditStack.Count - 1))
        m_colDxOldEditStack.Remove(m_colDxOldEditStack.Item(m_colDxOldEditStack.Count - 1))

        ' The arguments are the swap of Redo's. SetCurrentDistricts clears its second argument
        ' first, so the post-edit shapes go and the pre-edit shapes are written.
        SetCurrentDistricts(pOldDistricts, pNewDistricts)
        'set the edit flags
        If m_colDxNewEditStack.Count = 0 Then
            m_bHasEdits = False
        Else
            m_bHasEdits = True
        End If
    End Sub

    ''' <summary>
    ''' Finds the plan map again and attaches the map and layout handlers. This is the same wiring
    ''' OpenDocument does after SetMaps.
    ''' </summary>
    Private Sub CompletePlan() Implements IDxExtension.CompletePlan
        Try
            Call SetMaps()
            m_pMapEvents = m_pLayers
            m_pLayoutEvents = m_pMxDoc.PageLayout
        Catch ex As Exception
            MsgBox("Error in IDxExtension_CompletePlan. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Complete Plan")
        End Try
    End Sub

    Private Sub ValidatePlan() Implements IDxExtension.ValidatePlan
        m_bValidPlan = True
    End Sub
 
    ''' <summary>
    ''' Called by the host when the extension unloads. It releases plan, workspace, stack and layer
    ''' references and detaches the document, map and layout handlers.
    ''' </summary>
    Private Sub Shutdown() Implements IExtension.Shutdown

        'Object references, component shutdown, ect.
        m_pPW = Nothing
        m_pPlanStat = Nothing
        m_pDxPrivileges = Nothing
        m_pPlanProps = Nothing
        m_colDxNewEditStack = Nothing
        m_colDxOldEditStack = Nothing
        m_colDxNewRedoStack = Nothing
        m_colDxOldRedoStack = Nothing
        m_colAvailableFields = Nothing
        m_colSelectedFields = Nothing
        m_pDxInitialDistricts = Nothing
        m_pPlan = Nothing
        m_pPlanGeographyLayer = Nothing
        m_pLayers = Nothing
        m_pFeatureWS = Nothing
        m_pSAFormProperties = Nothing
        m_pSGFormProperties = Nothing
        m_pLayoutEvents = Nothing
        m_pDocumentEvents = Nothing
        m_pMapEvents = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing

    End Sub


    ''' <summary>
    ''' Reads symbology type then fill type, the order in which Save writes them. The stream holds
    ''' bare values, so the two methods must stay in step.
    ''' </summary>
    Private Sub Load(ByVal Stream As IVariantStream) Implements IPersistVariant.Load

        m_iSymbologyType = CInt(Stream.Read)
        m_iFillType = CInt(Stream.Read)

    End Sub

    ''' <summary>
    ''' Writes the two persisted settings. Any value added here must be read back at the same
    ''' position in Load.
    ''' </summary>
    Private Sub Save(ByVal Stream As IVariantStream) Implements IPersistVariant.Save

        Stream.Write(m_iSymbologyType)
        Stream.Write(m_iFillType)

    End Sub
 
    ''' <summary>
    ''' In layout view with a valid plan, finds the data frame, title, statistics table and chart
    ''' elements by name. It deletes and rebuilds the title, table and chart inside their old
    ''' envelopes and moves the data frame to fixed page coordinates by orientation.
    ''' </summary>
    Private Sub m_pageEvents_PageSizeChanged() Handles m_pageEvents.PageSizeChanged
        Dim pActiveView As IActiveView
        Dim GraphicsContainer As IGraphicsContainer
        Dim pTbl As ITable
        Dim pTableFrame As ESRI.ArcGIS.ArcMapUI.ITableFrame
        Dim bTitleFound As Boolean
        Dim bTableFound As Boolean
        Dim bChartFound As Boolean
        Dim pTextElement As ITextElement
        Dim pActiveElement As IElement
        Dim pMapElement As IElement
        Dim pTableElement As IElement
        Dim pChartElement As IElement
        Dim pElementProp As IElementProperties
        Dim pTitleEnv As IEnvelope = Nothing
        Dim pTableEnv As IEnvelope
        Dim pChartEnv As IEnvelope = Nothing

        If m_bValidPlan = True Then
            ' Re-points the properties field at the current plan before its table names are read
            ' below.
            m_pPlanProps = m_pPlan
            Dim sText As String
            Dim dX As Double
            Dim dY As Double

            pActiveElement = Nothing
            pTextElement = Nothing
            pMapElement = Nothing
            pTableElement = Nothing
            pChartElement = Nothing

            Dim pTxtSymbol As ITextSymbol
            sText = ""
            ' These values are used as the x range of the data frame. Both orientations place the
            ' frame with x from 0.5 to 8 and y between 4 and 10 page units.
            dX = 0.5
            dY = 8

            Dim pPageLayout As IPageLayout
            pPageLayout = m_pMxDoc.PageLayout
            ' Only layout view is handled, where the active view is also the graphics container
            ' that holds the page elements.
            If TypeOf m_pMxDoc.ActiveView Is IPageLayout Then
                GraphicsContainer = m_pMxDoc.ActiveView

                GraphicsContainer.Reset()
                pActiveElement = GraphicsContainer.Next

                ' One pass over all elements. A later element with the same name replaces an
                ' earlier match, so only the last element of each name is rebuilt.
                Do Until pActiveElement Is Nothing
                    Dim pElemProp As IElementProperties
                    pElemProp = pActiveElement

                    ' The map frame must both carry the name Layers and report the type Data
                    ' Frame. Other elements are matched by name alone.
                    If pElemProp.Name = MAP_ELEMENT_NAME And pElemProp.Type = "Data Frame" Then
                        pMapElement = pActiveElement
                    ElseIf pElemProp.Name = TITLE_ELEMENT_NAME Then
                        pTextElement = pActiveElement
                        sText = pTextElement.Text
                        pTitleEnv = pActiveElement.Geometry.Envelope
                    ElseIf pElemProp.Name = TABLE_ELEMENT_NAME Then
                        pTableElement = pActiveElement
                        pTableEnv = pTableElement.Geometry.Envelope
                    ElseIf pElemProp.Name = CHART_ELEMENT_NAME Then
                        pChartElement = pActiveElement
                        pChartEnv = pChartElement.Geometry.Envelope
                    End If
                    pActiveElement = GraphicsContainer.Next
                Loop

                bTitleFound = Not pTextElement Is Nothing
                bTableFound = Not pTableElement Is Nothing
                bChartFound = Not pChartElement Is Nothing

                ' The title is rebuilt as bold 18-point Arial text with its old text, in its old
                ' envelope. It is re-added at index 0 under the same name.
                If bTitleFound = True Then
                    'the title element is the top element in the pagelayout,
                    GraphicsContainer.DeleteElement(pTextElement)
                    pTextElement = New TextElement
                    pActiveElement = pTextElement
                    pActiveElement.Geometry = pTitleEnv
                    Dim pFont As stdole.IFontDisp
                    pFont = New stdole.StdFont
                    pFont.Bold = True
                    pFont.Size = 18
                    pFont.Name = "Arial"
                    pTxtSymbol = New TextSymbol
                    pTxtSymbol.Font = pFont

                    pTextElement.Symbol = pTxtSymbol
                    pTextElement.Text = sText
                    pElementProp = pTextElement
                    pElementProp.Name = TITLE_ELEMENT_NAME
                    GraphicsContainer.AddElement(pTextElement, 0)
                End If


                If Not pMapElement Is Nothing Then
                    Dim pEnv As IEnvelope
                    pEnv = New Envelope
                    If pPageLayout.Page.Orientation = 1 Then
                        pEnv.PutCoords(dX, 10, dY, 4)
                    ElseIf pPageLayout.Page.Orientation = 2 Then
                        pEnv.PutCoords(0.5, 10, 8, 4)
                    End If
                    pMapElement.Geometry = pEnv
                    pElementProp = pMapElement
                    pElementProp.Name = MAP_ELEMENT_NAME
                    ' The frame is changed in place rather than deleted and re-added, so the
                    ' container must be told to update it.
                    If m_bValidPlan Then GraphicsContainer.UpdateElement(pMapElement)
                End If

                ' The table element is replaced by a new table frame bound to the plan statistics
                ' table. Its display rectangle takes the old envelope's width and height rounded
                ' to whole numbers; for example, 7.6 by 2.4 becomes 8 by 2.
                If bTableFound = True Then
                    GraphicsContainer.DeleteElement(pTableElement)
                    pTableEnv = pTableElement.Geometry.Envelope
                    pTbl = m_pFeatureWS.OpenTable(m_pPlanProps.PlanStatsTable)
                    pTableFrame = New ESRI.ArcGIS.EditorExt.TableFrame
                    pTableFrame.Table = pTbl
                    pTableElement = pTableFrame
                    Dim pTableView As ITableView2
                    pTableView = pTableFrame.TableView
                    Dim DispRect As tagRECT
                    DispRect.top = 0
                    DispRect.left = 0
                    DispRect.right = CInt(pTableEnv.Width)
                    DispRect.bottom = CInt(pTableEnv.Height)
                    pTableView.Table = pTbl
                    pTableView.Show(0, DispRect, True)
                    pTableElement.Geometry = pTableEnv
                    pElementProp = pTableElement
                    pElementProp.Name = TABLE_ELEMENT_NAME
                    GraphicsContainer.AddElement(pTableElement, 0)
                End If

                ' The chart is reloaded from chart.bmp in the temp folder, so it shows whatever
                ' image was last written there. It is re-added at index 1.
                If bChartFound = True Then
                    GraphicsContainer.DeleteElement(pChartElement)
                    pChartElement = GetChartImage()
                    pChartElement.Geometry = pChartEnv
                    pElementProp = pChartElement
                    pElementProp.Name = CHART_ELEMENT_NAME
                    GraphicsContainer.AddElement(pChartElement, 1)
                End If

                ' Only the graphics phase is redrawn for the container, which avoids redrawing the
                ' map layers.
                pActiveView = m_pMxDoc.ActiveView
                'Do this to improve the performance 
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, GraphicsContainer, Nothing)

                m_pMxDoc.UpdateContents()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads chart.bmp from the user's temp folder into a BMP picture element. A missing or
    ''' unreadable file throws, and this function has no handler of its own.
    ''' </summary>
    Private Function GetChartImage() As IElement
        Dim bmpPicture As IRasterPicture
        bmpPicture = New BasicRasterPicture
        Dim pElement As IOlePictureElement
        pElement = New BmpPictureElement
        Dim sFile As String
        sFile = System.IO.Path.GetTempPath() & "chart.bmp"

        pElement.ImportPicture(bmpPicture.LoadPicture(sFile))
        GetChartImage = pElement

    End Function

    ''' <summary>
    ''' Before the document closes, with the extension enabled and a valid plan, it clears the plan
    ''' selection and makes the plan map the active view. It then settles any editing session,
    ''' records a modify action when needed and writes the plan through WriteMXL. Finally it turns
    ''' on relative paths. The return value is never assigned, so it is always False.
    ''' </summary>
    Private Function m_pDocumentEvents_BeforeCloseDocument() As Boolean Handles m_pDocumentEvents.BeforeCloseDocument
        Try
            Dim fOps As IFileOperations
            Dim iReturn As Integer
            Dim pMgr As New PlanManager

            If m_ExtState <> esriExtensionState.esriESEnabled Then
                Exit Function
            End If

            If m_bValidPlan Then
                'If the plan was never initialized, then just bounce
                'components were never made
                ClearSelection()
 
                'If there is no a valid active view, make it the pagelayout which is the only valid one
                If Not TypeOf m_pMxDoc.ActiveView Is IMap Then
                    ' Any view that is not a map, meaning the page layout, is replaced by the plan
                    ' map.
                    m_pMxDoc.ActiveView = m_pLayers
                End If
                fOps = New FileOperations

                'Check for edits
                If m_eEditState = esriDxEditState.esriDxStateEditing Then
                    'Check for edits
                    If m_bHasEdits Then
                        ' The user is asked only when undo is enabled. With undo disabled, pending
                        ' edits are left as they are and the session simply ends.
                        If m_bEnableUndoRedo Then
                            iReturn = MsgBox("Save Edits?", MsgBoxStyle.YesNo, "Save Edits")
                            ' Yes commits the edits through SaveEdits and then saves the districts
                            ' through FileOperations. No rolls the plan table back from the backup
                            ' and restores the initial shapes.
                            If iReturn = MsgBoxResult.Yes Then
                                'save the edits to the plan
                                SaveEdits(True)
                                m_bHasEdits = False
                                'save the new districts to the mxl file
                                'For a no edit condition the mxl will be saved below
                                fOps.SaveEdits(Me)
                            Else
                                SaveEdits(False)
                                m_pMxDoc.ActiveView.Refresh()
                            End If
                        End If
                    Else
                        ' Without edits, the backup taken at the start of editing is no longer
                        ' needed.
                        DeletePlanBackUpTable()
                    End If
                    ' The field is written directly, so the EditState setter's map selection
                    ' clearing does not run here. ClearSelection above has already cleared the
                    ' plan selection.
                    m_eEditState = esriDxEditState.esriDxStateNotEditing
                    m_colDxNewEditStack = Nothing
                    m_colDxOldEditStack = Nothing
                    m_colDxNewRedoStack = Nothing
                    m_colDxOldRedoStack = Nothing
                    m_pDxInitialDistricts = Nothing
                End If
                'Make sure the mxd has relative paths for deployment

                If g_bModified Then
                    ' The global g_bModified decides whether a modify entry is added to the plan
                    ' history before the plan is written.
                    pMgr.RecordPlanAction(PlanManager.dxPlanAction.dxHistoryModifyPlan, _
                                          m_pPlanProps, m_pPlanProps.PlanName)
                    pMgr = Nothing
                End If

                fOps.WriteMXL(Me)
                If m_pMxDoc.RelativePaths = False Then
                    m_pMxDoc.RelativePaths = True
                End If

            End If
            fOps = New FileOperations
            pMgr = Nothing
        Catch ex As Exception
            MsgBox("Error in m_pDocumentEvents_BeforeCloseDocument. " & _
                "Error number: " & CStr(Err.Number) & " Description: " & _
                Err.Description, MsgBoxStyle.Information, _
                "Before Close Document")
        End Try
    End Function

    ''' <summary>
    ''' Clears the published workspace path before the enabled check, so other sessions stop
    ''' treating this plan as open even when the extension is disabled. With a valid plan,
    ''' transaction logging on the statistics object is then switched off.
    ''' </summary>
    Private Function m_pDocumentEvents_CloseDocument() As Boolean Handles m_pDocumentEvents.CloseDocument
        ' The closed document's plan is no longer open in this session.
        m_sPGDBFile = ""

        If m_ExtState <> esriExtensionState.esriESEnabled Then
            Exit Function
        End If

        If m_bValidPlan Then
            If Not m_pPlanStat Is Nothing Then
                m_pPlanStat.EnableTransactions = False

            End If

        End If


    End Function

    ''' <summary>
    ''' A new empty document holds no plan. It marks the plan invalid, detaches map events and
    ''' installs a fresh Plan with its properties view. Layout events stay attached.
    ''' </summary>
    Private Function m_pDocumentEvents_NewDocument() As Boolean Handles m_pDocumentEvents.NewDocument
        Try
            SetHelp("New Doc")
            'If ArcMap was already open and then BSolid is opened as a new document
            m_bValidPlan = False

            'Reset the pagelayout and map events to nothing
            m_pMapEvents = Nothing
            m_pPlan = New esriDistGenPlan.Plan
            m_pPlanProps = m_pPlan
            InitMain.SetAppHome()

        Catch ex As Exception
            MsgBox("Error in NewDocument event handler. Error number: " & CStr(Err.Number) & _
                ". Error description: " & _
                    Err.Description, MsgBoxStyle.Information, _
                    "New Document")
        End Try

    End Function

    ''' <summary>
    ''' Shows the districting popup menu in data view when the extension is enabled and the plan is
    ''' valid. The early exits return False. Once the view checks pass the result is True, whether
    ''' or not the command bar was found; bFound is never returned.
    ''' </summary>
    Private Function m_pDocumentEvents_OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Handles m_pDocumentEvents.OnContextMenu
        Dim bFound As Boolean
        If m_bValidPlan = False Or m_ExtState <> esriExtensionState.esriESEnabled Then
            bFound = False
            Exit Function
        End If


        ' Cast the ActiveView property to IActiveView
        Dim pActiveView As IActiveView
        pActiveView = m_pMxDoc.ActiveView

        ' Check to see if the current view is the PageLayout view
        If TypeOf pActiveView Is IPageLayout Then
            ' Layout view returns False and shows nothing from this extension.
            bFound = False
            Exit Function
        End If

        Dim pDoc As IDocument
        ' Cast the Document property to IDocument since it is not 
        ' exposed on MxDocument
        pDoc = m_pMxDoc

        Dim pUid As UID
        pUid = New UID
        ' The UID for the districting menu on the map TOC.
        pUid.Value = "{8C8E2E86-F43A-4ea5-8B42-AE0E53B91C6E}"

        Dim pCommandBar As ICommandBar
        pCommandBar = pDoc.CommandBars.Find(pUid, False, False)

        If Not pCommandBar Is Nothing Then
            bFound = True
            'Popup the command bar in the location of the mouse click If 

            pCommandBar.Popup(0, 0)
        End If
        pDoc = Nothing

        pUid = Nothing
        pCommandBar = Nothing


        m_pDocumentEvents_OnContextMenu = True
         

    End Function

    ''' <summary>
    ''' Opens the plan stored with the document, and the order of steps matters. ReadXML needs the
    ''' new plan object, and the duplicate check needs the workspace path read from XML. PlanSetup
    ''' needs the workspace from SetWorkspace, and statistics are built only after the plan is
    ''' active. It returns True only when setup gets past the statistics step; each of the three
    ''' early exits clears the valid flag.
    ''' </summary>
    Private Function m_pDocumentEvents_OpenDocument() As Boolean Handles m_pDocumentEvents.OpenDocument
        Try
            Dim bOK As Boolean
            Dim bPlanOpen As Boolean
            Dim pMgr As New PlanManager

            SetHelp()

            InitMain.SetAppHome()

            ' Opening a document always enables the extension, even if the user had disabled it.
            If Not m_ExtState = esriExtensionState.esriESEnabled Then
                m_ExtState = esriExtensionState.esriESEnabled
            End If

            ' Set before setup, so map events raised while layers load run their plan checks. Each
            ' failure path below clears it again.
            m_bValidPlan = True
            m_pPlan = New esriDistGenPlan.Plan
            m_pPlanProps = m_pPlan
            m_pPW = New PlanWorkspace 'get a hang of the plan work space

            ' The plan definition is read from the process's current directory.
            bOK = ReadXML()

            If bOK = False Then
                m_bValidPlan = False
                Exit Function
            End If

            Write2Log("OpenDocument: m_pPlanProps.PlanWorkspacePath: " &
                           m_pPlanProps.PlanWorkspacePath)
            'Only tests GDB and ACCESS
            m_sPGDBFile = ""
            ' The path was cleared first so that this session's own old value cannot match in the
            ' duplicate check, which walks every session including this one.
            bPlanOpen = IsPlanOpen(m_pPlanProps.PlanWorkspacePath)
            If bPlanOpen = True Then
                MsgBox("The application has detected that a plan in the same plan workspace is already open" & vbCrLf & _
                          "Please close other plans before opening a new plan.", MsgBoxStyle.Critical, _
                          "Open Plan")
                m_bValidPlan = False
                ' A duplicate plan shuts down the whole ArcMap application, not just this
                ' document.
                m_pApp.Shutdown()
                Exit Function
            End If

            SetWorkspace()
            ' From here, layer deletions rerun CheckPlanValidity unless PlanSetup turns the flag
            ' off.
            bdeletedLayersNotify = True
            SetMaps()
            ' Map events are attached only after SetMaps, so they watch the plan map. If no map is
            ' named Layers, they attach to whatever m_pLayers held before.
            m_pMapEvents = m_pLayers
            m_pLayoutEvents = m_pMxDoc.PageLayout
            bOK = True

            'Check we have a workspace 
            If m_pFeatureWS Is Nothing Then
                ' SetWorkspace only reports its errors in a message, so a Nothing workspace here
                ' is how its failure shows up.
                MsgBox("Error Getting Plan Workspace. ", MsgBoxStyle.Critical, "Open Document Event")
                m_bValidPlan = False
                Exit Function
            End If
            PlanSetup()

            SetSpatialReference()

            DisplayCaption()
            'place the Dx's districts into the plan workspace
            m_pPW.ActivePlan = m_pPlan
            ' Statistics read the plan properties and take the undo setting here. The
            ' EnableUndoRedo property setter depends on this object existing.
            m_pPlanStat = New PlanStatistics
            m_pPlanStat.CurrPlanProps = m_pPlanProps
            m_pPlanStat.populateCurStatsForm()
            m_pPlanStat.EnableTransactions = m_bEnableUndoRedo
            m_bOpenDocument = True

            ' Marks the districts as changed so the plan's consumers treat them as needing an
            ' update.
            m_pPlanProps.DistrictsUpdated = True

            SetSymbology()

            m_pDocumentEvents_OpenDocument = m_bOpenDocument

            pMgr.RecordPlanAction(PlanManager.dxPlanAction.dxHistoryOpenPlan, m_pPlanProps, _
                m_pPlanProps.PlanName)
            pMgr = Nothing
            ' Published only after a successful open. From now on IsPlanOpen in other sessions
            ' sees this path.
            m_sPGDBFile = m_pPlanProps.PlanWorkspacePath
            pMgr = Nothing

        Catch ex As Exception
            MsgBox("Error in OpenDocument event.", MsgBoxStyle.Information, _
            "Open Document Event")
        End Try

    End Function

    ''' <summary>
    ''' Clears the plan selection held by the statistics object and resets the Selection flag. It
    ''' does nothing before statistics exist.
    ''' </summary>
    Private Sub ClearSelection()
        If Not m_pPlanStat Is Nothing Then
            m_pPlanStat.ClearSelection(True)
            m_bSelection = False
        End If
    End Sub


    ''' <summary>
    ''' Shows the plan name in the window title; for example, plan North gives "Plan:  North" with
    ''' two spaces.
    ''' </summary>
    Private Sub DisplayCaption()
        Try

            m_pApp.Caption = "Plan:  " & m_pPlanProps.PlanName

        Catch ex As Exception
            MsgBox("Error in DisplayCaption.", MsgBoxStyle.Information, "Open Document")
        End Try
    End Sub

    ''' <summary>
    ''' Labels a feature layer through its first annotation class. It sets the expression and text
    ''' symbol, marks the expression as script or simple, and turns annotation on. Text that sorts
    ''' after "Function" in case-insensitive order counts as a script. For example, "Function
    ''' FindLabel ( ... )" starts with "Function" and is longer, so it compares greater. A Nothing
    ''' layer leaves everything unchanged.
    ''' </summary>
    Public Sub DisplayLabels(ByRef pFL As IFeatureLayer, ByRef pTextSymbol As ISymbol, _
                                ByVal sExpression As String)
        Try
            Dim pAnnoProps As IAnnotateLayerProperties
            Dim pLEProps As ILabelEngineLayerProperties
            Dim pOverposterProps As IBasicOverposterLayerProperties
            Dim pGeoFeatureLayer As IGeoFeatureLayer
            pGeoFeatureLayer = pFL
            Dim pAnnoPropsCol As IAnnotateLayerPropertiesCollection
            If Not pFL Is Nothing Then
                pAnnoPropsCol = pGeoFeatureLayer.AnnotationProperties
                ' Index 0 is the layer's first annotation class; any other classes are left
                ' untouched.
                pAnnoPropsCol.QueryItem(0, pAnnoProps, Nothing, Nothing)
                pLEProps = pAnnoProps
                pLEProps.Expression = sExpression

                'check for label expression (simple case = no brackets, execute the script function
                pAnnoProps = pLEProps
                If StrComp(sExpression, "Function", CompareMethod.Text) > 0 Then
                    pLEProps.IsExpressionSimple = False
                    pAnnoProps.DisplayAnnotation = True
                    pOverposterProps = New BasicOverposterLayerProperties
                Else
                    pLEProps.IsExpressionSimple = True
                End If

                pLEProps.Symbol = pTextSymbol
                pGeoFeatureLayer.DisplayAnnotation = True

            End If
            pAnnoPropsCol = Nothing
            pAnnoProps = Nothing
            pLEProps = Nothing
            pGeoFeatureLayer = Nothing
            pOverposterProps = Nothing

        Catch ex As Exception
            MsgBox("An Error occurred with the Overview window." & vbCrLf & _
                     "Some features may no be available.", MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Labels only LOCKED features of the source geography with the lock symbol from LabelRenderer.
    ''' </summary>
    Private Sub DisplaySourceLabels()
        On Error GoTo errHandler

        ' For example, with plan table PLAN every field reference becomes [PLAN.LOCK_STATUS].
        Dim sListTable As String
        sListTable = m_pPlanProps.PlanTable

        Dim sExpresssion As String
        ' This builds a VBScript label function that returns LOCK_STATUS only when it is "LOCKED", so
        ' unlocked features get no label. Field names are qualified with the plan table name,
        ' which is how joined fields are addressed.
        sExpresssion = "Function FindLabel ( [" & sListTable & ".LOCK_STATUS] )" & vbCrLf & _
                "If [" & sListTable & ".LOCK_STATUS] = " & Chr(34) & "LOCKED" & Chr(34) & " Then" & vbCrLf & _
                "FindLabel = [" & sListTable & ".LOCK_STATUS]" & vbCrLf & "End If" & vbCrLf & "End Function"

        Dim pLabelRenderer As ILabelRenderer

        pLabelRenderer = New LabelRenderer
        Dim pTextSymbol As ITextSymbol
        pTextSymbol = pLabelRenderer.GetLockSymbol
        ' The parentheses make VB pass a temporary copy of the property value ByRef, so
        ' DisplayLabels cannot replace the plan's source geography reference.
        DisplayLabels((m_pPlan.SourceGeography), pTextSymbol, sExpresssion)
        pLabelRenderer = Nothing
        Exit Sub
errHandler:
        MsgBox("Error in DisplaySourceLabels. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Display Source Labels")

        pLabelRenderer = Nothing
        pTextSymbol = Nothing

    End Sub

    ''' <summary>
    ''' Returns a copy of the active plan's district list, with each district's Shape replaced by
    ''' the geometry currently stored for it in the plan geography feature class. Features are
    ''' matched by the value of the district ID field. Any error shows a message and returns
    ''' Nothing.
    ''' </summary>
    Private Function GetCurrentDistricts() As IDxDistricts
        GetCurrentDistricts = Nothing
        Dim pDistList As IDxDistricts
        Dim distID As Integer
        Dim pFeat As IFeature
        Dim pFeatClass As IFeatureClass
        Dim pFeatCursor As IFeatureCursor = Nothing
        Try
            ' As a side effect, m_pPlan is replaced by the plan workspace's active plan.
            m_pPlan = m_pPW.ActivePlan

            pDistList = m_pPlan.Districts.Copy
            If m_pPlanGeographyLayer Is Nothing Then
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
            End If
            pFeatClass = m_pPlanGeographyLayer.FeatureClass
            ' A recycling cursor is enough here because each feature's values are read before the
            ' next feature is fetched.
            pFeatCursor = pFeatClass.Search(Nothing, True)
            pFeat = pFeatCursor.NextFeature

            Do Until pFeat Is Nothing
                ' The ID value indexes the copied list directly. For example, a feature whose ID
                ' field holds 3 updates District(3); the field itself is chosen by index through
                ' DistrictIDField.
                distID = CInt(pFeat.Value(m_pPlan.Districts.DistrictIDField))
                'update the old district definition
                pDistList.District(distID).Shape = pFeat.Shape
                pFeat = pFeatCursor.NextFeature
            Loop

            GetCurrentDistricts = pDistList

            pDistList = Nothing
        Catch ex As Exception
            MsgBox("Error in GetCurrentDistricts. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Get Districts")
        Finally
            If Not pFeatCursor Is Nothing Then
                ' The final release frees the COM cursor and its locks at once instead of waiting
                ' for garbage collection.
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            End If
            pFeatClass = Nothing
            pFeatCursor = Nothing
            pFeat = Nothing

        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the plan's districts as NumDistricts + 1 entries: number 0 named Unassigned and the
    ''' rest D1 to Dn. For example, NumDistricts 3 gives Unassigned, D1, D2 and D3. Errors only show
    ''' a message.
    ''' </summary>
    Private Sub GetDistricts()

        Dim i As Integer
        Dim pDistrict As IDxDistrict
        Try
            m_pPlan.Districts.DeleteAll()
            For i = 0 To m_pPlanProps.NumDistricts
                pDistrict = New DxDistrict
                pDistrict.DistrictNumber = i

                If i = 0 Then
                    pDistrict.Name = "Unassigned"
                Else
                    pDistrict.Name = "D" & CStr(i)
                End If

                m_pPlan.Districts.AddDistrict(pDistrict)

            Next i

            ' Field indexes that GetCurrentDistricts, UpdatePlanRenderer and SetSymbology later
            ' use to read the ID and name fields.
            m_pPlan.Districts.DistrictIDField = 2
            m_pPlan.Districts.DistrictNameField = 3
        Catch ex As Exception
            MsgBox("error " & CStr(Err.Number) & " " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Hands this extension to FileOperations.ReadXML, together with the current directory, and
    ''' returns its result. An exception shows a message and yields False.
    ''' </summary>
    Private Function ReadXML() As Boolean
        On Error GoTo errHandler
        Dim pFileOperations As IFileOperations
        pFileOperations = New FileOperations
        ReadXML = pFileOperations.ReadXML(Me, CurDir())
        pFileOperations = Nothing
        Exit Function
errHandler:
        MsgBox("Error in ReadXML. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Read XML")

        pFileOperations = Nothing

    End Function
     
    ''' <summary>
    ''' True commits the edits. It empties the stacks, clears statistics transactions and deletes
    ''' the backup, then takes a new backup and baseline while editing continues with undo enabled.
    ''' False discards the edits. It writes the initial shapes back, undoes one statistics
    ''' transaction per recorded edit and restores the plan table from the backup. It then resets
    ''' the stacks and takes a new baseline.
    ''' </summary>
    Private Sub SaveEdits(ByVal bSave As Boolean)

        Try
            Dim i As Integer

            'commit changes if true, otherwise undo changes
            If bSave Then
                'clear our stacks
                m_colDxNewEditStack = New ArrayList
                m_colDxOldEditStack = New ArrayList
                m_colDxNewRedoStack = New ArrayList
                m_colDxOldRedoStack = New ArrayList
                m_pPlanStat.ClearTransactions()
                DeletePlanBackUpTable()
                'create new statistics baseline
                If m_eEditState = esriDxEditState.esriDxStateEditing Then
                    If m_bEnableUndoRedo Then
                        EnableUndoRedo()
                    End If
                End If
            Else
                'return to the initial districts and statistics  
                'We need to set up a new set of districts to have a new reference to the districts in the plan table
                SetCurrentDistricts(m_pDxInitialDistricts, Nothing)
                ' Nothing as the second argument skips the clearing step, so only the initial
                ' shapes are written. One UndoTransaction runs per undo entry; for example, three
                ' edits with one already undone make two calls.
                For i = 1 To m_colDxOldEditStack.Count
                    m_pPlanStat.UndoTransaction()
                Next i
                ' The backup is consumed here; RowBackPlanTable deletes it after copying.
                RowBackPlanTable() ' restore the saved plan table to the current plan table
                m_pPlanStat.ClearTransactions()
                'clear our stacks
                m_colDxNewEditStack = New ArrayList
                m_colDxOldEditStack = New ArrayList
                m_colDxNewRedoStack = New ArrayList
                m_colDxOldRedoStack = New ArrayList
                'set up the new initial state.
                'This is probably not necessary, but it doesn't hurt
                m_pDxInitialDistricts = GetCurrentDistricts()
            End If

            ' Redraws only the selection phase, since committing or discarding changes which
            ' features are selected.
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

        Catch ex As Exception
            MsgBox("Error in SaveEdits. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Save Edits")
        End Try

    End Sub

    Private Sub RowBackPlanTable()
        'After clicking the cancel button to revert the edit, roll back to the old version of plan table from the backup table
        Dim pSrcTable As ITable
        Dim pDesTable As ITable
        Dim pDS As IDataset
        Dim sName As String
        Dim pRow As IRow
        Dim pSearchCursor As ICursor = Nothing
        Dim pRowBuffer As IRowBuffer
        Dim pInsertCursor As ICursor

        Try
            ' Copies the backup's rows over the plan table, then deletes the backup, so a second
            ' rollback has nothing to restore.
            sName = m_pPlanProps.PlanTable & "_BACKUP"

            pSrcTable = m_pFeatureWS.OpenTable(sName)

            pDesTable = m_pFeatureWS.OpenTable(m_pPlanProps.PlanTable)

            If pSrcTable Is Nothing Then
                MsgBox("No backup plan table found. ", MsgBoxStyle.Information, "Row Back Plantable")
                Exit Sub
            End If


            ' CopyTableValues first empties the plan table, so afterwards it holds exactly the
            ' backup rows.
            CopyTableValues(pSrcTable, pDesTable)

            pDS = pSrcTable
            If Not pDS Is Nothing Then
                ' release our references to the table
                If pDS.CanDelete Then
                    pDS.Delete()
                Else
                    MsgBox("Error deleting the backup table.", MsgBoxStyle.Information, "Roll Back Plantable")
                End If
            End If


        Catch ex As Exception
            MsgBox("Error in RollBackPlanTable. ", MsgBoxStyle.Information, "Roll Back Plan Table")
        Finally
            If Not pSearchCursor Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pSearchCursor)
            End If
            pSrcTable = Nothing
            pDS = Nothing
            pDesTable = Nothing
            pRow = Nothing
            pSearchCursor = Nothing
            pRowBuffer = Nothing
            pInsertCursor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the current plan table's backup if the workspace lists one; a missing backup is not
    ''' an error. Any failure only shows a message.
    ''' </summary>
    Private Sub DeletePlanBackUpTable()
        On Error GoTo errHandler
        Dim pDS As IDataset
        Dim sName As String
        Dim pSrcTable As ITable
        sName = m_pPlanProps.PlanTable & "_BACKUP"

        If BackupTableExists(m_pFeatureWS, sName) Then
            pSrcTable = m_pFeatureWS.OpenTable(sName)
            If pSrcTable Is Nothing Then
                MsgBox("No backup plan table found. ", MsgBoxStyle.Information, "Delete Plan BackUp Table")
                Exit Sub
            End If
            pDS = pSrcTable
            If Not pDS Is Nothing Then
                ' release our references to the table
                If pDS.CanDelete Then
                    pDS.Delete()
                Else
                    MsgBox("Error deleting the backup table.", MsgBoxStyle.Information, "Row Back Plantable")
                    Exit Sub
                End If
            End If
        End If

        Exit Sub
errHandler:

        MsgBox("Error in DeletePlanBackUpTable.", MsgBoxStyle.Information, "Delete Backup Table")

        pDS = Nothing
        pSrcTable = Nothing

    End Sub
    ''' <summary>
    ''' Replaces every row of the destination with copies of the source rows, matching values by
    ''' field position. Both tables therefore need the same field order, which the cloned schema
    ''' from CreateBackupTable provides.
    ''' </summary>
    Private Sub CopyTableValues(ByRef pSrcTable As ITable, ByRef pDesTable As ITable)
        Dim pRow As IRow
        Dim pSearchCursor As ICursor = Nothing
        Dim pRowBuffer As IRowBuffer
        Dim pInsertCursor As ICursor = Nothing
        Dim i As Integer
        Try
            'reset the new table to 0 rows
            pDesTable.DeleteSearchedRows(Nothing)
            ' Before this search, the destination was emptied by deleting with no filter. A
            ' recycling cursor is enough because each row is copied before the next is fetched.
            pSearchCursor = pSrcTable.Search(Nothing, True)
            pRow = pSearchCursor.NextRow
            ' A buffered insert cursor reuses one row buffer for every inserted row.
            pInsertCursor = pDesTable.Insert(True)
            pRowBuffer = pDesTable.CreateRowBuffer
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Do Until pRow Is Nothing
                ' Field i of the source row goes into field i of the buffer, so a different field
                ' order would put values in the wrong columns.
                For i = 0 To pRowBuffer.Fields.FieldCount - 1
                    pRowBuffer.Value(i) = pRow.Value(i)
                Next i
                pInsertCursor.InsertRow(pRowBuffer)
                pRow = pSearchCursor.NextRow
            Loop
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox("Error in CopyTableValues.", MsgBoxStyle.Information, "Copy Table Values")
        Finally
            If Not pSearchCursor Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pSearchCursor)
            End If
            If Not pInsertCursor Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pInsertCursor)
            End If
            ' Puts the pointer back if an error left the wait cursor showing.
            If System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Try
    End Sub
    'applies changes to the district shapes and updates the map
    Private Sub SetCurrentDistricts(ByRef pAdd As IDxDistricts, ByRef pRemove As IDxDistricts)
        ' For each district in pRemove, sets an empty polygon on the plan geography feature whose
        ' DIST_ID equals its number. Then, for each district in pAdd, it writes that district's
        ' shape to its feature. Removal runs first, so a district present in both sets ends with
        ' its pAdd shape. If a district number has no feature, the handler shows a message and the
        ' districts already written stay written.
        Dim i As Integer
        Dim pFeat As IFeature
        Dim pFeatClass As IFeatureClass
        Dim pQueryFilter As IQueryFilter
        Dim pDist As IDxDistrict
        Dim distID As Integer
        Dim pFeatCursor As IFeatureCursor = Nothing
        Dim pPgon As IPolygon
        Try

            If m_pPlanGeographyLayer Is Nothing Then
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
            End If

            pFeatClass = m_pPlanGeographyLayer.FeatureClass
            'populate our new districts from the shape definition
            If Not pRemove Is Nothing Then
                ' Only the first feature matching each district number is changed.
                For i = 0 To pRemove.DistrictCount - 1
                    pDist = pRemove.District(i)

                    distID = pDist.DistrictNumber
                    'search the district geometry feature class for the dist id in question
                    'add all blocks that intersect the district
                    pQueryFilter = New QueryFilter
                    pQueryFilter.SubFields = "*"
                    ' For example, district 4 gives the filter DIST_ID = 4. The field name is
                    ' fixed here, while GetCurrentDistricts reads the ID by field index.
                    pQueryFilter.WhereClause = "DIST_ID = " & CStr(distID)
                    ' A non-recycling cursor is used because the fetched feature is changed and
                    ' stored.
                    pFeatCursor = pFeatClass.Search(pQueryFilter, False)

                    pFeat = pFeatCursor.NextFeature
                    pPgon = New Polygon
                    pFeat.Shape = pPgon
                    pFeat.Store()
                    ' Each cursor is released before the next district, so only one cursor is open
                    ' at a time.
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                    pFeatCursor = Nothing

                Next i
            End If
            'populate our new districts from the shape definition
            If Not pAdd Is Nothing Then
                ' Runs after the removals, so the written shapes are not cleared again.
                For i = 0 To pAdd.DistrictCount - 1
                    pDist = pAdd.District(i)

                    distID = pDist.DistrictNumber
                    'search the district geometry feature class for the dist id in question
                    'add all blocks that intersect the district
                    pQueryFilter = New QueryFilter
                    pQueryFilter.SubFields = "*"
                    pQueryFilter.WhereClause = "DIST_ID = " & CStr(distID)
                    pFeatCursor = pFeatClass.Search(pQueryFilter, False)
                    pFeat = pFeatCursor.NextFeature
                    pFeat.Shape = pDist.Shape
                    pFeat.Store()
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                    pFeatCursor = Nothing
                Next i

            End If
            ' A full refresh draws the changed district shapes.
            m_pMxDoc.ActiveView.Refresh()
            pFeatClass = Nothing
            If Not pFeatCursor Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            End If
            pFeatCursor = Nothing
            pFeat = Nothing
            pQueryFilter = Nothing
            pDist = Nothing
            pPgon = Nothing


        Catch ex As Exception
            MsgBox("Error in SetCurrentDistricts. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Current Districts")
            If Not pFeatCursor Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                pFeatCursor = Nothing
            End If
        End Try

    End Sub

    'Checks for help toc
    Private Function TestHelpForError() As Boolean
        ' Returns True whenever looking up the help table of contents bar does not throw, whether
        ' or not a bar comes back. Returns False otherwise.
        Try
            Dim pUID As New UID
            pUID.Value = "{119591D1-0255-11D2-8D20-080009EE4E51}" 'help toc

            Dim HelpTOCBar As ICommandBar
            HelpTOCBar = m_pApp.Document.CommandBars.Find(pUID, False, False)

            TestHelpForError = True

        Catch ex As Exception
            TestHelpForError = False
        End Try
    End Function

    ''' <summary>
    ''' When TestHelpForError passes, adds two items to the help table of contents bar and marks
    ''' each one to start a group.
    ''' </summary>
    Private Sub SetHelp(Optional ByRef calledFrom As String = "unk")
        Try
            Dim pTOCUID As UID
            pTOCUID = New UID
            Dim pItemUID As UID
            pItemUID = New UID
            Dim pHelpBar As ICommandBar
            Dim pCmdItem As ICommandItem
            Dim pUIDItemcls As UID
            pUIDItemcls = New UID

            'check for ESRI Help toc
            If TestHelpForError() = True Then
                'Assuming not, get the Help TOC in the ESRI Explorer
                pTOCUID.Value = "{119591D1-0255-11D2-8D20-080009EE4E51}"

                'Get the Help TOC
                pHelpBar = m_pApp.Document.CommandBars.Find(pTOCUID, False, False)

                'ArcMap Help
                pItemUID.Value = "{B9D3BAA1-71CC-4d56-A549-4D2761F758E2}"
                ' The ArcMap help item goes to position 1; the districting item is then appended
                ' at the bar's default position.
                pCmdItem = pHelpBar.Add(pItemUID, 1)
                pCmdItem.Group = True

                'Add the Districting help location
                pUIDItemcls.Value = "{BB321580-2CF5-41b0-A1B7-E99B48D75F62}" 'Districting folder
                pCmdItem = pHelpBar.Add(pUIDItemcls)
                pCmdItem.Group = True
            Else
                'Do NOT add help options to help toc
            End If

            pCmdItem = Nothing
            pHelpBar = Nothing
            pItemUID = Nothing
            pTOCUID = Nothing
            pUIDItemcls = Nothing

        Catch ex As Exception
            MsgBox("Error in SetHelp. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description & " Line Number: " & CStr(Erl),
                    MsgBoxStyle.Information, "Set Help") 'this should never happen
        End Try
    End Sub

    ''' <summary>
    ''' Picks the map named Layers. If several maps share that name the last one wins, and if none
    ''' does, m_pLayers keeps its earlier value.
    ''' </summary>
    Private Sub SetMaps()
        Dim i As Short
        Dim sName As String
        Dim pMaps As IMaps

        pMaps = m_pMxDoc.Maps
        For i = 0 To pMaps.Count - 1
            sName = pMaps(i).Name
            If sName = MAP_ELEMENT_NAME Then
                m_pLayers = pMaps(i)
            End If
        Next i
        pMaps = Nothing
    End Sub

    Private Sub SetPlanGeography(ByRef pFL As IFeatureLayer)
        On Error GoTo errhandler
        If pFL Is Nothing Then
            MsgBox("pFL is nothing")
        End If
        ' The plan layer must be selectable for district editing through the map. The same layer
        ' is then cached and handed to SetDistricts.
        pFL.Selectable = True
        m_pPlanGeographyLayer = pFL
        Call SetDistricts(m_pPlan, pFL)

        Exit Sub
errhandler:

        MsgBox("Error in SetPlanGeography. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Plan Geography")

    End Sub

    Private Sub SetSourceGeography(ByRef pFL As IFeatureLayer)
        Try
            If pFL Is Nothing Then
                MsgBox("pFL geog is nothing")
            End If
            ' Turns on layer caching for the source geography before it is attached to the plan.
            pFL.Cached = True
            m_pPlan.SourceGeography = pFL
        Catch ex As Exception
            MsgBox("An error occurred with the SourceGeography layer." & vbCrLf & _
                      "Please remove the layer and try again.", MsgBoxStyle.Critical, "Error")
            ' On error the plan's source geography is cleared rather than left partly set.
            m_pPlan.SourceGeography = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the cached plan geography layer when it is empty and reads that layer's spatial
    ''' reference.
    ''' </summary>
    Private Sub SetSpatialReference()
        Try
            Dim pGeoDataset As IGeoDataset
            Dim pSR As ISpatialReference
            If m_pPlanGeographyLayer Is Nothing Then
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
            End If

            pGeoDataset = m_pPlanGeographyLayer
            If Not pGeoDataset Is Nothing Then
                pSR = pGeoDataset.SpatialReference
            End If
            pSR = Nothing
            pGeoDataset = Nothing
        Catch ex As Exception
            MsgBox("Error in SetSpatialReference. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Spatial Reference")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the user workspace for the plan's workspace path through DxAdmin_ado. On error
    ''' m_pFeatureWS keeps its earlier value, and OpenDocument's Nothing check is what stops the
    ''' open.
    ''' </summary>
    Private Sub SetWorkspace()
        Try
            Dim pAdmin As DxAdmin_ado
            pAdmin = New DxAdmin_ado
            pAdmin.DXWSPath = m_pPlanProps.PlanWorkspacePath
            m_pFeatureWS = pAdmin.GetDxUserWorkspace
            pAdmin = Nothing
        Catch ex As Exception
            MsgBox("Error in SetWorkspace. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description,
                    MsgBoxStyle.Information, "Workspace")
        End Try
    End Sub

    Private Sub ShowToolBar()
        Try
            Dim pCommandBar As ICommandBar
            Dim pDoc As IDocument

            pDoc = m_pMxDoc
            Dim pUid As UID
            pUid = New UID
            If Not pDoc Is Nothing Then
                pUid.Value = "{9E0C5EAA-1E5A-4ca8-A797-785585B7668F}" 'GUID For the district menu item on the TOC
                pCommandBar = pDoc.CommandBars.Find(pUid, False, False)
                If Not pCommandBar Is Nothing Then
                    ' The bar is docked visible only when found and hidden; an already visible bar
                    ' is left alone.
                    If Not pCommandBar.IsVisible = True Then
                        pCommandBar.Dock(esriDockFlags.esriDockShow, Nothing)
                    End If
                End If
            End If
            pCommandBar = Nothing
            pUid = Nothing
            pDoc = Nothing
        Catch ex As Exception
            MsgBox("The Districting Extension Toolbar could not be displayed." & vbCrLf & _
                      "Please verify that the UI has been installed.", MsgBoxStyle.Information, "Error")
        End Try
    End Sub


    ''' <summary>
    ''' Sets up the plan layer's display: labels from the district name field, and a plan renderer
    ''' tied to the current plan, category, symbology and fill type. A layer without a plan renderer
    ''' first gets a new DistrictRenderer with its legend. The plan renderer is then updated in
    ''' place.
    ''' </summary>
    Private Sub UpdatePlanRenderer()
        Try
            'this procedure will change to the new classes
            Dim pPlanFC As IGeoFeatureLayer
            Dim pPlanFL As IFeatureLayer
            Dim sFieldName As String
            Dim pPlanRend As IPlanRenderer
            Dim pLabelRenderer As ILabelRenderer
            Dim pTextSymbol As ITextSymbol
            ' The layer description is set to the plan name only when the layer is first looked up
            ' here.
            If m_pPlanGeographyLayer Is Nothing Then
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
                Dim pLayerGenProps As ILayerGeneralProperties
                pLayerGenProps = m_pPlanGeographyLayer
                pLayerGenProps.LayerDescription = m_pPlanProps.PlanName
            End If

            pPlanFC = m_pPlanGeographyLayer

            pPlanFL = pPlanFC
            ' DistrictNameField is an index, and its name builds a simple expression; for example,
            ' a field DIST_NAME gives [DIST_NAME].
            sFieldName = pPlanFL.FeatureClass.Fields.Field(m_pPlan.Districts.DistrictNameField).Name

            pLabelRenderer = New LabelRenderer
            pTextSymbol = pLabelRenderer.GetLabelSymbol()
            DisplayLabels(pPlanFC, pTextSymbol, "[" & sFieldName & "]")

            ' A freshly loaded plan layer gets the district renderer and its legend.
            If Not TypeOf pPlanFC.Renderer Is IPlanRenderer Then
                ' A layer whose renderer is not a plan renderer gets a new DistrictRenderer with
                ' its legend.
                pPlanRend = New DistrictRenderer
                pPlanRend.CreateLegend()
                pPlanFC.Renderer = pPlanRend
            End If
            ' After the replacement above, this branch runs for every layer that reaches this
            ' point.
            If TypeOf pPlanFC.Renderer Is IPlanRenderer Then
                pPlanRend = pPlanFC.Renderer
                pPlanRend.Plan = m_pPlan
                pPlanRend.Category = m_sCategory
                pPlanRend.SymbologyType = m_iSymbologyType
                pPlanRend.FillType = m_iFillType
                pPlanRend.Update()
            End If

            pPlanFC = Nothing
            pPlanFL = Nothing
            pLabelRenderer = Nothing
            pTextSymbol = Nothing
            pPlanRend = Nothing
        Catch ex As Exception
            MsgBox("Error in UpdatePlanRenderer. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Update Renderer")
        End Try
    End Sub

    'this procedure retrieves a plan's current renderer.  This renderer is used to change the symbols for the panel and the map.
    Private Sub GetCurrPlanRenderer()
        On Error GoTo errhandler
        Dim pPlanFC As IGeoFeatureLayer
        Dim pPlanFL As IFeatureLayer
        Dim pLabelRenderer As ILabelRenderer
        Dim pTextSymbol As ITextSymbol
        Dim pPlanRend As IPlanRenderer

        'Having problems with identifying the right planRenderer
        If m_pPlanGeographyLayer Is Nothing Then
            ' Fills the cached plan geography layer when it is empty before its renderer is
            ' inspected.
            m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)

        End If
        pPlanFC = m_pPlanGeographyLayer

        pPlanFL = pPlanFC

        If TypeOf pPlanFC.Renderer Is IPlanRenderer Then
            pPlanRend = pPlanFC.Renderer
        End If

        Exit Sub
errhandler:
        MsgBox("Error in GetCurrPlanRenderer. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Plan Renderer")

        pPlanFC = Nothing
        pPlanFL = Nothing
        pLabelRenderer = Nothing
        pTextSymbol = Nothing
        pPlanRend = Nothing

    End Sub


    ''' <summary>
    ''' Gives the source geography layer the default source renderer, keyed on the joined lock
    ''' status field. Errors are swallowed silently, and the old renderer stays.
    ''' </summary>
    Private Sub UpdateSourceRenderer()
        Dim pSourceGeogFC As IGeoFeatureLayer
        Try
            Dim pSourceRend As ISourceRenderer
            pSourceRend = New SourceRenderer
            pSourceGeogFC = m_pPlan.SourceGeography
            Dim pCensusTableName As String
            pCensusTableName = m_pPlanProps.PlanTable
            ' For example, plan table PLAN keys the renderer on PLAN.LOCK_STATUS.
            pSourceGeogFC.Renderer = pSourceRend.SetDefaultRenderer(pCensusTableName & ".LOCK_STATUS")
            pSourceGeogFC = Nothing
            pSourceRend = Nothing
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns the plan geography's area of interest, grown by 5% of its width and height on every
    ''' side. For example, x from 0 to 100 and y from 0 to 40 become -5 to 105 and -2 to 42. After
    ''' an error it shows a message and returns Nothing.
    ''' </summary>
    Private Function GetAreaOfInterest() As IEnvelope
        On Error GoTo errhandler
        Dim pNewEnvelope As IEnvelope
        Dim pAOI As IEnvelope
        Dim pGeoDs As IGeoDataset
        pNewEnvelope = New Envelope

        'this gets the AOI from the plan geography not the source geography
        If m_pPlanGeographyLayer Is Nothing Then
            m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
        End If

        pAOI = m_pPlanGeographyLayer.AreaOfInterest

        pGeoDs = m_pPlanGeographyLayer

        ' The spatial reference is set before the coordinates so the envelope is in the layer's
        ' coordinate system.
        pNewEnvelope.SpatialReference = pGeoDs.SpatialReference

        Dim dWidth As Double
        Dim dHeight As Double
        dWidth = pAOI.Width * 0.05
        dHeight = pAOI.Height * 0.05

        pNewEnvelope.XMin = pAOI.XMin - dWidth
        pNewEnvelope.YMin = pAOI.YMin - dHeight
        pNewEnvelope.XMax = pAOI.XMax + dWidth
        pNewEnvelope.YMax = pAOI.YMax + dHeight

        GetAreaOfInterest = pNewEnvelope

        Exit Function
errhandler:
        MsgBox("Error in GetAreaOfInterest. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Area of Interest")

        pNewEnvelope = Nothing
        pAOI = Nothing
        pGeoDs = Nothing

    End Function

    Private Sub m_pLayoutEvents_FocusMapChanged() Handles m_pLayoutEvents.FocusMapChanged

    End Sub

    ''' <summary>
    ''' Any change to the plan map's contents rechecks validity. While the plan stays valid, long
    ''' legend labels are then trimmed.
    ''' </summary>
    Private Sub m_pMapEvents_ContentsChanged() Handles m_pMapEvents.ContentsChanged
        Write2Log("ContentsChanged")
        If m_ExtState = esriExtensionState.esriESEnabled Then
            Write2Log("Extension enabled")
            CheckPlanValidity()
            If m_bValidPlan Then 'trap all events
                Write2Log("Has valid plan")
                CheckLegendLabelLength()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Visits every layer of every map in the document, descending into group layers. Feature
    ''' layers go to CheckLabel, which acts only on the plan geography layer.
    ''' </summary>
    Private Sub CheckLegendLabelLength()
        On Error GoTo errhandler
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim lyrIdx As Integer
        Dim mapsIdx As Integer
        Write2Log("CheckLegendLabelLength")
        For mapsIdx = 0 To m_pMxDoc.Maps.Count - 1
            pMap = m_pMxDoc.Maps.Item(mapsIdx)

            Dim pfl As IFeatureLayer

            If pMap.LayerCount > 0 Then
                For lyrIdx = 0 To pMap.LayerCount - 1
                    pLayer = pMap.Layer(lyrIdx)
                    If TypeOf pLayer Is IFeatureLayer Then
                        Write2Log("pLayer is IFeatureLayer: " & pLayer.Name)
                        pfl = pLayer
                        CheckLabel(pfl)
                        pLayer = pfl
                    ElseIf TypeOf pLayer Is ICompositeLayer Then
                        Dim pcLayer As ICompositeLayer
                        pcLayer = pLayer
                        CheckCompositeLayer(pcLayer)
                        pLayer = pcLayer
                    End If
                Next
            End If
        Next mapsIdx
        Exit Sub
errhandler:
        MsgBox("Error in CheckLegendLabelLength. Error number: " & CStr(Err.Number) & ". Error Description: " & Err.Description, MsgBoxStyle.Information, "Check Legend Label")
    End Sub
    ''' <summary>
    ''' For the layer named like the plan geography layer, cuts each legend class label longer than
    ''' 30 characters to its first 30 and refreshes the table of contents after each change. For
    ''' example, a 42-character label keeps characters 1 to 30. Matching is by name, so another
    ''' layer with the same name is trimmed too.
    ''' </summary>
    Private Sub CheckLabel(ByRef pLayer As IFeatureLayer)
        On Error GoTo errhandler
        Write2Log("CheckLabel")
        Dim pLGInfo As ILegendInfo
        Dim pLG As ILegendGroup
        Dim pLegendClass As ILegendClass
        Dim i, j As Integer

        If m_pPlanGeographyLayer Is Nothing Then
            m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
        End If

        If Not m_pPlanGeographyLayer Is Nothing Then

            If pLayer.Name = m_pPlanGeographyLayer.Name Then
                Write2Log("Layer is plan geography Layer.")
                pLGInfo = pLayer
                If pLGInfo.LegendGroupCount > 0 Then

                    For i = 0 To pLGInfo.LegendGroupCount - 1
                        pLG = pLGInfo.LegendGroup(i)
                        If pLG.ClassCount > 0 Then
                            For j = 0 To pLG.ClassCount - 1
                                pLegendClass = pLG.Class(j)
                                If Len(pLegendClass.Label) > 30 Then
                                    'cycle through the class's labels to see if any don't fit in the character limit
                                    pLegendClass.Label = Left(pLegendClass.Label, 30)
                                    m_pMxDoc.UpdateContents()
                                    Write2Log("Shortened the label to 30 and updateContents.")

                                End If
                            Next j

                        End If
                    Next i
                End If
            End If

        End If
        Exit Sub
errhandler:
        MsgBox("Error in CheckLabel. Error number: " & CStr(Err.Number) & ". Error Description: " & Err.Description, MsgBoxStyle.Information, "Check Legend Label")
    End Sub
    ''' <summary>
    ''' Recurses through nested group layers, so feature layers at any depth reach CheckLabel.
    ''' </summary>
    Private Sub CheckCompositeLayer(ByRef pCompLayer As ICompositeLayer)
        On Error GoTo errhandler

        Dim lyrIdx As Integer
        Dim pLayer As ILayer

        If pCompLayer.Count > 0 Then
            For lyrIdx = 0 To pCompLayer.Count - 1
                pLayer = pCompLayer.Layer(lyrIdx)
                If TypeOf pLayer Is IFeatureLayer Then
                    Dim pFL As IFeatureLayer
                    pFL = pLayer
                    CheckLabel(pFL)
                    pLayer = pFL
                ElseIf TypeOf pLayer Is ICompositeLayer Then
                    Dim pCL As ICompositeLayer
                    pCL = pLayer
                    CheckCompositeLayer(pCL)
                    pLayer = pCL

                End If
            Next lyrIdx
        End If
        Exit Sub
errhandler:
        MsgBox("Error in CheckCompositeLayer. Error number: " & CStr(Err.Number) & ". Error Description: " & Err.Description, MsgBoxStyle.Information, "Check Legend Label")
    End Sub
    ''' <summary>
    ''' With the extension enabled and a valid plan, a newly added feature or group layer is moved
    ''' to the bottom of the focus map. The renderer is read, the view refreshed and the plan
    ''' geography layer looked up again. Any error skips to the cleanup without a message.
    ''' </summary>
    Private Sub m_pMapEvents_ItemAdded(ByVal Item As Object) Handles m_pMapEvents.ItemAdded
        On Error GoTo errhandler
        Dim pLayer As ILayer
        Dim pFL As IFeatureLayer
        Dim pCL As ICompositeLayer
        If m_ExtState = esriExtensionState.esriESEnabled Then

            If m_bValidPlan Then
                If TypeOf Item Is IFeatureLayer Or TypeOf Item Is IGroupLayer Then
                    pLayer = Item

                    ' The last index is the bottom of the drawing order, so the added layer draws
                    ' beneath the plan layers.
                    m_pMxDoc.FocusMap.MoveLayer(pLayer, m_pMxDoc.FocusMap.LayerCount - 1)

                    If TypeOf pLayer Is IFeatureLayer Then
                        pFL = pLayer
                    ElseIf TypeOf pLayer Is ICompositeLayer Then
                    End If
                End If

                GetCurrPlanRenderer()

                m_pMxDoc.ActiveView.Refresh()
                'Redraw the map and refresh to avoid artifact errors.
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)

            End If
        End If
errhandler:
        pLayer = Nothing
        pFL = Nothing
        pCL = Nothing
    End Sub


    ''' <summary>
    ''' Rechecks validity after a layer is removed, except while bdeletedLayersNotify is False
    ''' during PlanSetup's own removals.
    ''' </summary>
    Private Sub m_pMapEvents_ItemDeleted(ByVal Item As Object) Handles m_pMapEvents.ItemDeleted

        If bdeletedLayersNotify Then
            CheckPlanValidity()
        End If


    End Sub

    ''' <summary>
    ''' With the extension enabled and a plan marked valid, clears the valid flag in several cases.
    ''' The plan properties may be missing, the plan map may hold fewer than two layers or no
    ''' standalone table, or the plan or census geography layer may be absent by dataset name. The
    ''' flag is also cleared when no standalone table has the plan table's name, or when the census
    ''' layer shows no extra joined fields. It never sets the flag to True.
    ''' </summary>
    Private Sub CheckPlanValidity()
        Try
            Dim bFoundPlanGeog As Boolean
            Dim bFoundCensusGeog As Boolean
            Dim bFoundplanTable As Boolean
            Dim i As Integer
            Dim pFeatLayer As IFeatureLayer
            Dim pDataset As IDataset
            Dim sPlanGeogTable As String
            Dim sCensusGeogTable As String
            Dim sPlanTable As String
            Dim pStlaloneTableCol As IStandaloneTableCollection
            Dim pStandaloneTable As IStandaloneTable
            Dim pDispTable As IDisplayTable
            Dim pFeatCls As IFeatureClass
            Dim pCensusFeatLyr As IFeatureLayer
            If m_ExtState = esriExtensionState.esriESEnabled Then
                If m_bValidPlan Then 'trap all events
                    If m_pPlanProps Is Nothing Then
                        m_bValidPlan = False
                        Exit Sub
                    End If
                    ' Two layers are the minimum, one each for the plan and census geography.
                    If m_pLayers.LayerCount >= 2 Then
                        pStlaloneTableCol = m_pLayers
                        If pStlaloneTableCol.StandaloneTableCount < 1 Then
                            m_bValidPlan = False
                        Else
                            'Check to see if the required components have been opened
                            sPlanGeogTable = m_pPlanProps.PlanGeogTable
                            sCensusGeogTable = m_pPlanProps.CensusGeogTable
                            For i = 0 To m_pLayers.LayerCount - 1
                                If TypeOf m_pLayers.Layer(i) Is IFeatureLayer Then
                                    pFeatLayer = m_pLayers.Layer(i)
                                    If Not pFeatLayer Is Nothing Then
                                        If Not pFeatLayer.FeatureClass Is Nothing Then

                                            pDataset = pFeatLayer.FeatureClass

                                            'check the plan geography layer
                                            If UCase(pDataset.Name) = UCase(sPlanGeogTable) Then
                                                bFoundPlanGeog = True
                                            End If


                                            'check the census geography layesr
                                            If UCase(pDataset.Name) = UCase(sCensusGeogTable) Then
                                                pCensusFeatLyr = pFeatLayer
                                                pFeatCls = pCensusFeatLyr.FeatureClass
                                                bFoundCensusGeog = True
                                            End If
                                        End If
                                    End If
                                End If
                            Next i
                            ' Both geography layers must be present before the standalone tables
                            ' are searched.
                            If bFoundPlanGeog = False Or bFoundCensusGeog = False Then
                                m_bValidPlan = False
                            Else
                                sPlanTable = m_pPlanProps.PlanTable

                                'Check to see if the Table components has been opened in ArcMap
                                For i = 0 To pStlaloneTableCol.StandaloneTableCount - 1
                                    pStandaloneTable = pStlaloneTableCol.StandaloneTable(i)
                                    If UCase(pStandaloneTable.Name) = UCase(sPlanTable) Then
                                        bFoundplanTable = True
                                    End If
                                Next
                                If bFoundplanTable = False Then
                                    m_bValidPlan = False
                                Else
                                    pDispTable = pCensusFeatLyr
                                    If pDispTable Is Nothing = False And pFeatCls Is Nothing = False Then
                                        ' For example, a feature class with 8 fields and a display
                                        ' table with 8 fields marks the plan invalid. A join that
                                        ' adds 4 fields gives 12, and the plan stays valid.
                                        If pDispTable.DisplayTable.Fields.FieldCount <= pFeatCls.Fields.FieldCount Then
                                            m_bValidPlan = False
                                        End If
                                    End If
                                End If 'check to see if the table components has been added in the ArcMap
                            End If 'check to see if all required layers are opened
                        End If
                        'If only one layer is displayed, then fault the plan
                    Else
                        m_bValidPlan = False
                    End If
                End If 'trap all events
            End If
            pStlaloneTableCol = Nothing
            pFeatLayer = Nothing
            pStandaloneTable = Nothing
            pDispTable = Nothing
            pFeatCls = Nothing
            pCensusFeatLyr = Nothing
        Catch ex As Exception
            MsgBox("Error in CheckPlanValidity. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Plan Validity")
        End Try

    End Sub

    ''' <summary>
    ''' When the map selection becomes empty, the plan's own selection state is cleared to match.
    ''' </summary>
    Private Sub m_pMapEvents_SelectionChanged() Handles m_pMapEvents.SelectionChanged

        If m_bValidPlan Then
            If m_pMxDoc.FocusMap.SelectionCount = 0 Then

                ClearSelection()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks every application in the running object table and asks each ArcMap session for this
    ''' extension by name. It compares that extension's PGDBFile with the given path, ignoring case.
    ''' The first match means the plan is open. This session is part of the walk, so OpenDocument
    ''' clears its own path beforehand.
    ''' </summary>
    Private Function IsPlanOpen(ByVal sPlanPath As String) As Boolean
        Dim pAppRot As IAppROT
        Dim iCount As Integer
        Dim nPlanCount As Int16
        Dim i As Integer
        Dim pApplication As IApplication
        Dim pDxExtension As IDxExtension
        Dim bPlanOpen As Boolean


        'initialize to false
        bPlanOpen = False

        pAppRot = New AppROT
        iCount = pAppRot.Count
        Write2Log("IsPlanOpen: start. Number of Arcmap sessions: " & CStr(iCount))
        For i = 0 To iCount - 1
            pApplication = pAppRot.Item(i)
            If (TypeOf pApplication Is IMxApplication) And Not (TypeOf m_pApp Is ESRI.ArcGIS.CatalogUI.IGxApplication) Then
                Write2Log("IsPlanOpen: " & pApplication.Name)
                ' TryCast yields Nothing for sessions without this extension, and those sessions
                ' are skipped.
                pDxExtension = TryCast(pApplication.FindExtensionByName("Generic Districting Extension"), IDxExtension)
                If pDxExtension Is Nothing = False Then
                    Write2Log("IsPlanOpen: pDxExtension.PGDBFile: " & pDxExtension.PGDBFile)
                    ' Any single match is enough, since the count is at least 1 right after it is
                    ' incremented.
                    If UCase(pDxExtension.PGDBFile) = UCase(sPlanPath) Then
                        'This plan is already open
                        Write2Log("IsPlanOpen: the extension plan path is the same as the currently opening one.")
                        nPlanCount = nPlanCount + 1
                        If nPlanCount > 0 Then
                            'Plan is already open
                            bPlanOpen = True
                            Exit For
                        End If
                    End If
                End If

            End If
        Next i

        Write2Log("IsPlanOpen: nPlanCount: " & CStr(nPlanCount))
        Write2Log("IsPlanOpen: bPlanOpen: " & CStr(bPlanOpen))

        IsPlanOpen = bPlanOpen
        pDxExtension = Nothing

    End Function

    ''' <summary>
    ''' Chooses between two paths by the plan map's layer count. With more than one layer, the
    ''' document already holds the plan layers: each one is matched to the census or plan geography
    ''' table by dataset name and registered. With one or no layer, leftovers and standalone tables
    ''' are removed with deletion checks muted and the symbology defaults are restored. The plan
    ''' then loads its data; on success, renderers, source labels and the zoomed extent are set up.
    ''' </summary>
    Private Sub PlanSetup()
        On Error GoTo errhandler
        Dim pFeatLayer As IFeatureLayer
        Dim pDS As IDataset
        Dim pUid As UID
        Dim pEnumLayer As IEnumLayer
        pUid = New UID
        'this procesure sets up the geography layers in the plan.
        If m_pLayers.LayerCount > 1 Then
            ' Layers are filtered by this UID, and True searches inside group layers as well.
            pUid.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = m_pLayers.Layers(pUid, True)

            pFeatLayer = pEnumLayer.Next

            Do Until pFeatLayer Is Nothing

                pDS = pFeatLayer.FeatureClass

                If Not pDS Is Nothing Then
                    'check the census geography layers
                    If UCase(pDS.Name) = UCase(m_pPlanProps.CensusGeogTable) Then
                        SetSourceGeography(pFeatLayer)

                        'check the plan geography layer
                    ElseIf UCase(pDS.Name) = UCase(m_pPlanProps.PlanGeogTable) Then
                        SetPlanGeography(pFeatLayer)

                    End If
                End If

                pFeatLayer = pEnumLayer.Next
            Loop

        Else
            If m_pLayers.LayerCount = 1 Then
                ' Deletion checks are muted so the removals below do not mark the plan invalid.
                bdeletedLayersNotify = False
                Dim pStalonTabCol As IStandaloneTableCollection
                pStalonTabCol = m_pLayers
                If pStalonTabCol.StandaloneTableCount > 0 Then
                    pStalonTabCol.RemoveAllStandaloneTables()
                End If
                ' The single remaining layer is removed before LoadData runs against the map and
                ' workspace.
                m_pLayers.DeleteLayer(m_pLayers.Layer(0))
            End If
            m_iSymbologyType = SYMBOLOGY_DROPLINE
            m_bDistrictLabels = True

            Dim bLoaded As Boolean
            ' LoadData receives the document, the plan map and the plan workspace.
            bLoaded = m_pPlan.LoadData(m_pMxDoc, m_pLayers, m_pFeatureWS)
            If m_pPlanGeographyLayer Is Nothing Then
                m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
            End If

            If bLoaded Then
                UpdatePlanRenderer()
                UpdateSourceRenderer()
                DisplaySourceLabels()
                ' The plan map is made active before its extent is set, so the zoom to the padded
                ' area of interest applies to that map.
                m_pMxDoc.ActiveView = m_pLayers
                m_pMxDoc.ActiveView.Extent = GetAreaOfInterest()
            End If

            m_pMxDoc.UpdateContents()
            m_pMxDoc.ActiveView.Refresh()
        End If


        Exit Sub
errhandler:
        MsgBox("Error in PlanSetup. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Plan Setup")

        pFeatLayer = Nothing
        pDS = Nothing
        pUid = Nothing
        pEnumLayer = Nothing

    End Sub
     
    ''' <summary>
    ''' Pushes symbology type, fill type and label visibility onto the plan layer's renderer. It
    ''' then labels the first annotation class by the district name field and shows or hides the
    ''' labels according to m_bDistrictLabels. The layer's renderer must already be a plan renderer,
    ''' or the cast fails into the handler.
    ''' </summary>
    Private Sub SetSymbology()
        'sets the label with the traditional approach
        On Error GoTo errhandler

        Dim pAnnoLayerPropsCol As IAnnotateLayerPropertiesCollection
        Dim pTextSymbol As ITextSymbol
        Dim pLabelRenderer As ILabelRenderer

        Dim sFieldName As String
        m_pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, m_pPlan)
        Dim pPlanFC As IGeoFeatureLayer
        pPlanFC = m_pPlanGeographyLayer
        Dim pPlanRend As IPlanRenderer
        ' UpdatePlanRenderer, run during PlanSetup, is where a plan renderer is attached to a
        ' freshly loaded layer.
        pPlanRend = pPlanFC.Renderer
        pPlanRend.SymbologyType = m_iSymbologyType
        pPlanRend.FillType = m_iFillType
        pPlanRend.DisplayLabels = m_bDistrictLabels
        pPlanRend.Update()
        pLabelRenderer = New LabelRenderer
        pTextSymbol = GetDistrictSymbol()
        Dim pFC As IFeatureClass
        pFC = m_pPlanGeographyLayer.FeatureClass
        sFieldName = pFC.Fields.Field(m_pPlan.Districts.DistrictNameField).Name

        pAnnoLayerPropsCol = pPlanFC.AnnotationProperties
        Dim pLabeleEngineLayerProps As ILabelEngineLayerProperties
        Dim pAnnoProps As IAnnotateLayerProperties
        ' Index 0 is the first annotation class, the same one DisplayLabels configures.
        pAnnoLayerPropsCol.QueryItem(0, pAnnoProps, Nothing, Nothing)
        pLabeleEngineLayerProps = pAnnoProps
        pLabeleEngineLayerProps.Expression = "[" & sFieldName & "]"
        pAnnoProps = pLabeleEngineLayerProps
        pAnnoProps.DisplayAnnotation = True
        ' Layer-level annotation follows the district label setting; the annotation class itself
        ' is always switched on above.
        If m_bDistrictLabels Then
            pPlanFC.DisplayAnnotation = True
        Else
            pPlanFC.DisplayAnnotation = False
        End If

        m_pMxDoc.ActiveView.Refresh()
        m_pMxDoc.UpdateContents()

        Exit Sub
errhandler:
        MsgBox("Error in SetSymbology. " & "Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Symbology")

        pFC = Nothing
        pPlanFC = Nothing
        pLabelRenderer = Nothing
        pAnnoLayerPropsCol = Nothing
        pTextSymbol = Nothing
        pAnnoProps = Nothing
        pPlanRend = Nothing
        pLabeleEngineLayerProps = Nothing

    End Sub

    'this procedure retieves the symbol for district labesl
    Private Function GetDistrictSymbol()
        ' Loads Districting.style from the Styles folder under the application home. It scans the
        ' Districts category of the Labels class for the item named District 1 and returns its
        ' text symbol. It returns Nothing when that item is missing or any step fails. No return
        ' type is declared, so the result is typed Object.
        Dim ptextSymbol As ITextSymbol

        On Error GoTo errhandler
        Dim pstylegal As IStyleGallery
        Dim pStyleGalleryStorage As IStyleGalleryStorage
        pstylegal = New ESRI.ArcGIS.Framework.StyleGallery

        pStyleGalleryStorage = pstylegal
        Dim ditrstyle As String
        ' The path is built from the global application home that InitMain.SetAppHome sets during
        ' document events.
        ditrstyle = InitMain.g_AppHome & "\Styles\Districting.style"

        pStyleGalleryStorage.AddFile(ditrstyle)

        Dim pEnumStyleGalleryItem As IEnumStyleGalleryItem
        ' Items are filtered by class Labels and category Districts; the empty string is the style
        ' set argument.
        pEnumStyleGalleryItem = pstylegal.Items("Labels", "", "Districts")

        Dim pStyleGalleryItem As IStyleGalleryItem

        pEnumStyleGalleryItem.Reset()

        pStyleGalleryItem = pEnumStyleGalleryItem.Next

        Do Until pStyleGalleryItem Is Nothing
            ' The loop stops at the first item with this exact name; otherwise the enumerator runs
            ' out and the item is Nothing.
            If pStyleGalleryItem.Name = "District 1" Then
                Exit Do
            Else
                pStyleGalleryItem = pEnumStyleGalleryItem.Next
            End If
        Loop

        If Not pStyleGalleryItem Is Nothing Then
            Dim pLabelstyl As ILabelStyle
            pLabelstyl = pStyleGalleryItem.Item
            ptextSymbol = pLabelstyl.Symbol
        End If

        GetDistrictSymbol = ptextSymbol
        Exit Function
errhandler:
        MsgBox("error in GetDistrictSymbol. " & "Error Number: " & CStr(Err.Number) & ". Description: " & Err.Description, MsgBoxStyle.OkOnly)

    End Function

    ''' <summary>
    ''' Plan action codes numbered 1 to 7, held as Integer values.
    ''' </summary>
    Public Enum dxPlanAction As Integer
        dxActionCreatePlan = 1
        dxActionOpenPlan = 2
        dxActionRetrievePlan = 3
        dxActionStorePlan = 4
        dxActionModifyPlan = 5
        dxActionCreateNewVersion = 6
        dxActionArchivePlan = 7
    End Enum

End Class
  
