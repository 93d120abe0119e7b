' Exports the active redistricting plan's geography layer as a shapefile chosen in a save dialog,
' merges in columns from the plan's statistics table, and optionally adds the result to the map.
' OnCreate must run first: it stores the application, document and districting extension that
' Enabled and OnClick read. OnClick validates the name and refuses a target already shown in the
' focus map. It then deletes an existing shapefile and its sidecar files and hands conversion and
' field copying to CreateShapefileUtility. AddShapefile and FileInArcMap are OnClick helpers that
' read the shared document field, and AddShapefile also reads the plan properties OnClick has just
' set.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports pelvaVan.IDxDiagramExt
Imports ESRI.ArcGIS.Geodatabase
Imports esriDistGenPlan
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports System.IO

<ProgId("CreateShapefile_NET.CreateShapefile"), Guid("676455C9-B5DE-4F03-9382-E4148878EDC5")> _
Public Class CreateShapefile
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Dim m_pApp As IApplication
    Dim m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Resolved once in OnCreate; Enabled returns False while it is Nothing, and OnClick
    ''' dereferences it without a check, relying on that Enabled gate.
    ''' </summary>
    Dim m_pDxExtension As pelvaVan.IDxExtension
    ''' <summary>
    ''' Set at the start of OnClick and cleared at its end, so it holds a value only during one
    ''' click; AddShapefile reads it to build the renderer.
    ''' </summary>
    Dim m_pPlanProp As esriDistGenPlan.IPlanProperties
    Dim m_sSourceWorkspacePath As String
    ''' <summary>
    ''' Created in the constructor so OnClick can switch the cursor at its start and restore it at
    ''' Exit_Sub.
    ''' </summary>
    Dim m_pMouseCursor As IMouseCursor

    Private Sub Class_Initialize_Renamed()
        m_pMouseCursor = New MouseCursor
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub

    ''' <summary>
    ''' Finalization drops the COM references held in the fields when the garbage collector collects
    ''' the command.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Create Shapefile..."
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'verify that the extension is turned on

            '    verify that the redistricting plan layers are valid

            Dim bEnable As Boolean
            Dim pStatus As IExtensionConfig
            Dim ipEdit As pelvaVan.IDxEdit

            ' The command is enabled only when the extension exists, is switched on, reports a
            ' valid plan and no districting edit session is active; any failed check leaves the
            ' result False.
            bEnable = False
            If (Not m_pDxExtension Is Nothing) Then
                pStatus = m_pDxExtension
                If (pStatus.State = esriExtensionState.esriESEnabled) Then
                    ipEdit = m_pDxExtension
                    If (m_pDxExtension.IsValid()) Then
                        If (ipEdit.EditState() = pelvaVan.esriDxEditState.esriDxStateNotEditing) Then
                            bEnable = True
                        End If
                    End If
                End If
            End If

            'if ArcMap is not in edit mode then enable button

            pStatus = Nothing
            ipEdit = Nothing

            ICommand_Enabled = bEnable

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Const cCreateShapefile As Integer = 1002
            ICommand_HelpContextID = cCreateShapefile
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = InitMain.g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Create Shapefile"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' Changed cursor to hourglass when process takes over a second.
        m_pMouseCursor.SetCursor(2)

        'create shapefile from redistricting plan
        Dim CreateShapefileUtil As CreateShapefileUtility
        CreateShapefileUtil = New CreateShapefileUtility
        ' Captured here because the default file name, the stats table name and AddShapefile's
        ' renderer all read it.
        m_pPlanProp = m_pDxExtension.Plan

        Dim pNewShapefile As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim ipFeatWks As IFeatureWorkspace
        Dim pPlanStatsTable As ITable

        Dim pGxDialog As IGxDialog = New GxDialogClass
        With pGxDialog
            .ButtonCaption = "Save"
            .AllowMultiSelect = False
            .Title = "Create Shapefile"
            ' Default name example: a plan named North gives PlanNorth.shp.
            .Name = "Plan" + m_pPlanProp.PlanName + ".shp"
            Dim pFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
            pFilter = New ESRI.ArcGIS.Catalog.GxFilterShapefilesClass
            .ObjectFilter = pFilter
        End With
        'output shapefile to user-specified location
        Dim pGxObj As ESRI.ArcGIS.Catalog.IGxObject
        Dim pFLayer As IFeatureLayer
        Dim pPlan As esriDistGenPlan.IPlan
        Dim bOpenDialog As Boolean
        ' DoModalSave returns False on cancel, which skips straight to the cleanup block.
        bOpenDialog = pGxDialog.DoModalSave(m_pApp.hWnd)
        If (bOpenDialog = True) Then
            pGxObj = pGxDialog.FinalLocation
            Dim sFolderName As String = pGxObj.FullName
            Dim sFName As String = pGxDialog.Name
            ' Only names containing a dot are split; a name such as .shp, whose part before the
            ' first dot is empty, is rejected, while a name with no dot passes unchecked.
            If InStr(sFName, ".") <> 0 Then
                Dim sSplitStr
                sSplitStr = Split(sFName, ".")
                If (Len(sSplitStr(0)) = 0) Then
                    MsgBox("Invalid filename: " & sFName & ".", MsgBoxStyle.Information, "Create Shapefile")
                    GoTo Exit_Sub
                End If
            End If
            ' Full target path, compared against the loaded layers before anything is deleted so
            ' that a shapefile shown in the map is left on disk.
            Dim sDataset As String = System.IO.Path.Combine(sFolderName, sFName)
            Dim Filename As String
            If (FileInArcMap(sDataset)) Then
                MsgBox("File " & sDataset & " is been used by an application and cannot be deleted. ", MsgBoxStyle.Information, "Create Shape File")
                GoTo Exit_Sub
            End If
            ' Sidecar files are removed only when the .shp itself exists, clearing the whole set
            ' so the converter can write a fresh dataset under the same name; each sidecar path is
            ' derived by replacing the .shp text in the path.
            If (File.Exists(sDataset)) Then
                File.Delete(sDataset)
                Filename = Replace(sDataset, ".shp", ".dbf")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".shx")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".prj")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".ain")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".aih")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".sbn")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
                Filename = Replace(sDataset, ".shp", ".sbx")
                If (File.Exists(Filename)) Then
                    File.Delete(Filename)
                End If
            End If
            pPlan = m_pDxExtension.Plan
            ' The plan's geography layer supplies the source features and schema for the
            ' conversion.
            pFLayer = UtilityFunctions.GetPlanGeographyLayer(m_pApp, pPlan)
            pNewShapefile = CreateShapefileUtil.CreateShapefile(pFLayer.FeatureClass, sFolderName, sFName)
            ' A Nothing result from the conversion skips field copying and the add-to-map prompt.
            If Not pNewShapefile Is Nothing Then
                ipFeatWks = m_pDxExtension.Workspace
                ' The stats table is opened by name from the extension's workspace; AddFields
                ' treats its first column as the district ID to match against the shapefile's
                ' DIST_ID.
                pPlanStatsTable = ipFeatWks.OpenTable(m_pPlanProp.PlanStatsTable)

                'add district fields (LongName, ShortName, Population and Deviation) to pNewShapefile attribute table
                CreateShapefileUtil.AddFields(pNewShapefile, pPlanStatsTable)

                'ask user to automatically load shapefile into ArcMap
                If (MsgBox("Add the shapefile to ArcMap?", MsgBoxStyle.YesNo, "Create Shapefile")) = MsgBoxResult.Yes Then
                    'add shapefile to map
                    AddShapefile(sFName, pNewShapefile)
                End If
            End If
        End If
' Reached after the normal path and after both rejected cases; this block resets the cursor and
' releases references.
Exit_Sub:
        ' Cursor should be set to default when the process is finished.
        m_pMouseCursor.SetCursor(0)
        pGxDialog = Nothing
        m_pPlanProp = Nothing
        CreateShapefileUtil = Nothing
        pNewShapefile = Nothing
        ipFeatWks = Nothing
        pPlanStatsTable = Nothing
        pGxObj = Nothing
        pFLayer = Nothing
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' hook is taken as the hosting IApplication; its document and the districting extension
        ' are cached for Enabled, OnClick and the helpers.
        m_pApp = hook
        m_pMxDoc = m_pApp.Document

        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)


    End Sub


    ''' <summary>
    ''' Wraps the new feature class in a layer named and described by its alias, removes features
    ''' whose SHAPE_Area is zero, then builds a renderer from the plan properties, adds the layer to
    ''' the focus map and redraws.
    ''' </summary>
    Private Sub AddShapefile(ByVal sShapefilename As String, ByRef pNewShapefile As ESRI.ArcGIS.Geodatabase.IFeatureClass)

        Dim pFLayer As IFeatureLayer
        pFLayer = New FeatureLayer
        Dim pLayerGen As ILayerGeneralProperties
        pFLayer.FeatureClass = pNewShapefile
        pFLayer.Name = pNewShapefile.AliasName

        pLayerGen = pFLayer
        pLayerGen.LayerDescription = pFLayer.Name
        Dim pQueryFilt As IQueryFilter
        pQueryFilt = New QueryFilter
        pQueryFilt.SubFields = "*"
        ' The where clause selects zero-area features; each returned row is checked again before
        ' it is deleted.
        pQueryFilt.WhereClause = "SHAPE_Area = " & CStr(0)
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        ' A non-recycling cursor returns each row as its own object, so the current row can be
        ' deleted while the loop goes on.
        pCursor = pFLayer.FeatureClass.Search(pQueryFilt, False)
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        pRow = pCursor.NextRow
        While Not pRow Is Nothing
            If (pRow.Value(pRow.Fields.FindField("SHAPE_Area")) = 0) Then
                pRow.Delete()
            End If
            pRow = pCursor.NextRow
        End While
        UtilityFunctions.CreateRenderer(pFLayer, m_pPlanProp, False)
        m_pMxDoc.FocusMap.AddLayer(pFLayer)
        m_pMxDoc.ActiveView.Refresh()

        ' Releases the search cursor's COM object at once instead of waiting for garbage
        ' collection.
        If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
    End Sub

    ''' <summary>
    ''' Returns True when a top-level, non-composite layer of the focus map points at the same path,
    ''' built as workspace path plus dataset name plus .shp and compared case-insensitively; for
    ''' example, workspace folder Data with dataset PlanA matches data\plana.shp.
    ''' </summary>
    Private Function FileInArcMap(ByRef sCurrShapeFileName) As Boolean
        Dim pFLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pDataset As IDataset
        Dim i As Integer
        Dim pWkspace As IWorkspace
        Dim Name As String
        Dim Path As String
        Dim sFullPath As String
        Dim bExists As Boolean

        bExists = False
        With m_pMxDoc.FocusMap
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer Or TypeOf .Layer(i) Is IGroupLayer Then
                    ' Composite layers, such as group layers, are skipped, and the loop only walks
                    ' top-level layers, so layers nested inside groups are never compared.
                    If Not TypeOf .Layer(i) Is ICompositeLayer Then
                        pFLayer = .Layer(i)

                        pFClass = pFLayer.FeatureClass
                        pDataset = pFClass
                        pWkspace = pDataset.Workspace
                        Name = pDataset.Name
                        Path = pWkspace.PathName
                        sFullPath = System.IO.Path.Combine(Path, Name)
                        sFullPath = sFullPath + ".shp"
                        ' The loop keeps scanning after a match; bExists can only change from
                        ' False to True.
                        If (UCase(sFullPath) = UCase(sCurrShapeFileName)) Then
                            bExists = True
                        End If
                    End If
                End If
            Next
        End With
        FileInArcMap = bExists

Exit_Function:

        pFLayer = Nothing
        pFClass = Nothing
        pDataset = Nothing
        pFLayer = Nothing
        pWkspace = Nothing


    End Function
End Class
