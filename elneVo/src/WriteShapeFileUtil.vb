Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports esriDistGenPlan
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Runtime.InteropServices

Class WriteShapeFileUtil
  Dim m_pNewShapefile As IFeatureClass
  Dim m_pWorkspace As IWorkspace

  ''' <summary>
  ''' Copies the plan geography feature class into a new shapefile, then appends the plan statistics
  ''' columns to it.
  ''' </summary>
  Public Function CreateShapefile(ByRef pPlanProp As IPlanProperties, _
                                  ByVal sShapefilePath As String, _
                                  ByVal sShapeFilename As String) As IFeatureClass

    ' Errors are passed over, so a failed step yields Nothing instead of an exception.
    On Error Resume Next
    'get the fields from an existing feature classes
    Dim pFWS As IFeatureWorkspace = m_pWorkspace
    Dim fc As IFeatureClass = pFWS.OpenFeatureClass(pPlanProp.PlanGeogTable)
    If fc Is Nothing Then
      Dim f As String = pPlanProp.PlanGeogTable
      Dim ffws As IFeatureWorkspace = m_pWorkspace
      fc = ffws.OpenFeatureClass(f)
    End If
    Dim pDS As IDataset = fc
    Dim pFCN As IFeatureClassName = pDS.FullName
    Dim pWSName As IWorkspaceName
    pWSName = New WorkspaceName

    pWSName.PathName = sShapefilePath
    pWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"

    Dim pName As IDatasetName
    pName = New FeatureClassName
    pName.Name = sShapeFilename
    pName.WorkspaceName = pWSName

    Dim pIName As IName = pName
    Dim pFeatureClass As IFeatureClass = pIName.Open

    Dim pFeatureSetDoc As IDataset

    ' An existing shapefile of the same name is deleted so the conversion can create it anew.
    If pFeatureClass.Fields.FieldCount > 0 Then
      'delete tempate shapefile if it exists.
      pFeatureSetDoc = pFeatureClass
      pFeatureSetDoc.Delete()
    End If

    Dim oFields As IFields = fc.Fields

    'Create a fieldchecker object.
    Dim pFieldChecker As IFieldChecker = New FieldChecker

    'Create a new Fields collection object and an enumFieldError collection object.
    Dim pNewFields As IFields = New Fields
    Dim pEnumFieldError As IEnumFieldError

    'Verify the supplied Fields object is valid, returning an enumFieldError and valid Fields set.
    pFieldChecker.Validate(oFields, pEnumFieldError, pNewFields)

    Dim pConverter As IFeatureDataConverter = New FeatureDataConverter
    'We have a feature class(pDS) and we do not have to reproject..Passing Nothing for a spatialReferenceDescription for no projection
    'If you need to apply a spatial reference to the output dataset or provide a different cluster tolerance for the output dataset,
    'simply pass in a new Spatial Reference Description object.
    pConverter.ConvertFeatureClass(pFCN, Nothing, Nothing, pName, Nothing, _
         pNewFields, "", 1000, 0)

    ' AddStats reopens the shapefile from disk and sets m_pNewShapefile.
    AddStats(pPlanProp, sShapefilePath, sShapeFilename)

    CreateShapefile = m_pNewShapefile

    pConverter = Nothing
    pFieldChecker = Nothing
    pEnumFieldError = Nothing
    oFields = Nothing
    pNewFields = Nothing
    pName = Nothing
    pWSName = Nothing
    pFCN = Nothing
    pDS = Nothing
    fc = Nothing
    pPlanProp = Nothing
    ' Cleared so a later call cannot return this shapefile; the caller keeps its own reference.
    m_pNewShapefile = Nothing

  End Function

  Private Sub AddStats(ByRef pPlanProp As IPlanProperties, ByVal sShapefilePath As String, ByVal sShapeFilename As String)
    On Error Resume Next

    Dim pWSFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
    Dim pFWS As IFeatureWorkspace = pWSFact.OpenFromFile(sShapefilePath, 0)
    m_pNewShapefile = pFWS.OpenFeatureClass(sShapeFilename)

    If m_pNewShapefile Is Nothing Then Exit Sub

    ' Count taken before the stats fields are added, so stats field i lands at index nFieldCount -
    ' 1 + i. With 4 shapefile fields, stats field 1 goes to index 4.
    Dim nDistID As Integer = m_pNewShapefile.FindField("DIST_ID")
    Dim nFieldCount As Integer = m_pNewShapefile.Fields.FieldCount
    Dim fwstats As IFeatureWorkspace = m_pWorkspace
    Dim t As ITable = fwstats.OpenTable(pPlanProp.PlanStatsTable)
    If t Is Nothing Then Exit Sub
    Dim statsfields As IFields = t.Fields
    ' Field 0 of the stats table is taken as the district key matching DIST_ID; it is not copied.
    Dim fdistid As String = statsfields.Field(0).Name
    'Add Statistic Fields into new shapfile
    Dim i As Integer
    For i = 1 To statsfields.FieldCount - 1
      m_pNewShapefile.AddField(statsfields.Field(i))
    Next

    Dim pFCursor As IFeatureCursor = m_pNewShapefile.Update(Nothing, False)
    Dim pFBuffer As IFeatureBuffer = pFCursor.NextFeature
    Dim pQuery As IQueryFilter
    pQuery = New QueryFilter
    pQuery.SubFields = "*"
    Dim pTCursor As ICursor
    Dim pRow As IRow
    Do While Not pFBuffer Is Nothing
      ' The id is put in unquoted, giving a numeric comparison such as "<key> = 3".
      pQuery.WhereClause = fdistid & " = " & pFBuffer.Value(nDistID)
      If Not pTCursor Is Nothing Then Marshal.ReleaseComObject(pTCursor)
      pTCursor = t.Search(pQuery, False)
      pRow = pTCursor.NextRow
      'add attributes to new shape file
      If Not pRow Is Nothing Then
        For i = 1 To pRow.Fields.FieldCount - 1
          pFBuffer.Value(i + (nFieldCount - 1)) = pRow.Value(i)
        Next
        pFCursor.UpdateFeature(pFBuffer)
      End If
      pFBuffer = pFCursor.NextFeature
    Loop

    ' Releases the cursors now instead of waiting for garbage collection.
    If Not pFCursor Is Nothing Then Marshal.ReleaseComObject(pFCursor)
    If Not pTCursor Is Nothing Then Marshal.ReleaseComObject(pTCursor)
    pFBuffer = Nothing
    pRow = Nothing
    pTCursor = Nothing
    pQuery = Nothing
    pFCursor = Nothing
    statsfields = Nothing
    t = Nothing
    pFWS = Nothing
    pWSFact = Nothing

  End Sub

  Private Function GetFeatureClass(ByRef FName As String) As IFeatureClass
    Dim pFWS As IFeatureWorkspace = m_pWorkspace
    Dim FClass As IFeatureClass = pFWS.OpenFeatureClass(FName)
    GetFeatureClass = FClass
  End Function

  Private Sub Class_Initialize_Renamed()
    ' Every plan table is opened through this workspace, taken once at construction.
    m_pWorkspace = g_DxAdmin.GetDxDataWorkspace()
  End Sub

  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

End Class
