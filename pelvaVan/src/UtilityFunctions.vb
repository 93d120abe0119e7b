' Shared helpers for a districting extension in ArcMap. They split paths, create a geodatabase
' table from field definitions, and rebuild a plan's district list from its plan-geography layer.
' They also find the extension and that layer in the application, add and remove in-memory joins,
' build color XML, write a debug log, and prune stale ArcCatalog cache files using registry
' install values. Every routine except InitializeColorsXMLDOC traps its own errors, so failures
' show up as Nothing, False or a partial result rather than as exceptions. InitializeColorsXMLDOC
' must create the singlecolor or symbolcolors root before InsertColorNode can fill it.
Option Explicit
Imports Microsoft.VisualBasic.Compatibility

Module UtilityFunctions
Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DistrictingExtension\UtilityFunctions.bas"
Public g_bModified As Boolean


''' <summary>
''' Returns the text before the last backslash and drops the backslash. Example: "C:\a\b.txt" has
''' length 10; the scan stops at offset 5, where character 5 is "\", so Left takes 10 - 6 = 4
''' characters and gives "C:\a". A trailing backslash gives offset 0 and is simply removed, while an
''' empty string fails at the first Mid.
''' </summary>
Public Function GetPath(ByVal sFullName As String) As String
  On Error GoTo ErrorHandler

  Dim iLen As Integer
  iLen = Len(sFullName)

  Dim iCurChar As Integer
  ' The scan starts at the last character and moves toward the start.
  iCurChar = 0

  Dim sChar As String
  sChar = Mid(sFullName, iLen - iCurChar, 1)

  ' If there is no backslash, Mid gets a start below
  ' 1 and raises; the handler shows a message and the result is Nothing.
  Do Until sChar = "\"
    iCurChar = iCurChar + 1
    sChar = Mid(sFullName, Len(sFullName) - iCurChar, 1)
  Loop

  GetPath = Left(sFullName, iLen - (iCurChar + 1))

  Exit Function

ErrorHandler:
  MsgBox("Error in GetPath. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Get Path")

End Function

''' <summary>
''' Creates table sName with one field per pFldDef entry, inside an edit session opened without
''' undo/redo and closed with saving. pFldDef is walked like a cursor: reset, read the current
''' entry, then nextItem.
''' </summary>
Public Sub CreateNewTable(ByVal sName As String, ByRef pFeatWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByRef pFldDef As elneVo.FieldDefs)
  On Error GoTo ErrorHandler
  Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace = pFeatWorkspace
  Dim pWorkspaceEdit As ESRI.ArcGIS.Geodatabase.IWorkspaceEdit = pWorkspace

  pWorkspaceEdit.StartEditing(False)
  pWorkspaceEdit.StartEditOperation()

  Dim pNewTable As ESRI.ArcGIS.Geodatabase.ITable
  Dim pNewField As ESRI.ArcGIS.Geodatabase.IField
  Dim pNewFields As ESRI.ArcGIS.Geodatabase.IFields
  Dim pNewFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
  Dim pNewFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit

  pNewFields = New ESRI.ArcGIS.Geodatabase.FieldsClass
  pNewFieldsEdit = pNewFields
  pNewFieldsEdit.FieldCount = pFldDef.Count
  pFldDef.reset()
  Dim i As Short
  For i = 0 To pFldDef.Count - 1
    pNewField = New ESRI.ArcGIS.Geodatabase.FieldClass
    pNewFieldEdit = pNewField
    With pNewFieldEdit
      .Name = pFldDef.FldName
      ' FldType holds the type code as text. CShort turns it into the field type, and the string
      ' test compares against the same code in text form, so only string fields get a length.
      .Type = CShort(pFldDef.FldType)
      If pFldDef.FldType = CStr(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString) Then .Length = pFldDef.FldLength()
    End With
    pNewFieldsEdit.Field(i) = pNewField
    pFldDef.nextItem()
  Next

  pNewTable = pFeatWorkspace.CreateTable(sName, pNewFields, Nothing, Nothing, "")

  pWorkspaceEdit.StopEditOperation()
  pWorkspaceEdit.StopEditing(True)

  pNewTable = Nothing
  pNewField = Nothing
  pNewFields = Nothing
  pNewFieldEdit = Nothing
  pNewFieldsEdit = Nothing

  Exit Sub
ErrorHandler:
  MsgBox("Error in CreateNewTable. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Create New Table")
  ' On failure, an open operation is aborted and editing is stopped without saving;
  ' IsInEditOperation needs the IWorkspaceEdit2 cast. If the cast at the top failed,
  ' pWorkspaceEdit is Nothing and this block is skipped.
  If Not pWorkspaceEdit Is Nothing Then
    If pWorkspaceEdit.IsBeingEdited() Then
      If CType(pWorkspaceEdit, ESRI.ArcGIS.Geodatabase.IWorkspaceEdit2).IsInEditOperation Then pWorkspaceEdit.AbortEditOperation()
      pWorkspaceEdit.StopEditing(False)
    End If
  End If
End Sub

''' <summary>
''' Replaces the plan's districts with entries 0 to NumDistricts, which is one more entry than
''' NumDistricts. Each name is the DIST_NAME of the first layer feature with a matching DIST_ID;
''' failing that, district 0 is "Unassigned" and the others take the prefix plus their number.
''' Example: caption "Ward", NumDistricts 3 and no layer give Unassigned, W1, W2, W3. An error ends
''' the loop, leaving only the districts added so far.
''' </summary>
Public Sub SetDistricts(ByRef pPlan As esriDistGenPlan.IPlan, ByRef pPlanGeog As ESRI.ArcGIS.Carto.IFeatureLayer)
  Dim pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
  On Error GoTo ErrorHandler

  Dim pDistricts As esriDistGenPlan.IDxDistricts
  Dim pDistrict As esriDistGenPlan.IDxDistrict
  Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
  Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
  Dim pPlanProps As esriDistGenPlan.IPlanProperties
  Dim sPrefix As String
  Dim iNumberDistricts As Integer
  Dim i As Integer

  pPlan.Districts.DeleteAll()
  pPlanProps = pPlan

  Select Case pPlanProps.DistrictCaption
    Case "District"
      sPrefix = "D"
    Case "Ward"
      sPrefix = "W"
    Case "Precinct"
      sPrefix = "P"
    Case "Region"
      sPrefix = "R"
    Case "AD"
      sPrefix = "AD"
    Case "CD"
      sPrefix = "CD"
    Case "ED"
      sPrefix = "ED"
    Case "SD"
      sPrefix = "SD"
    Case Else
      sPrefix = "D"
  End Select

  If Not pPlanGeog Is Nothing Then
    iNumberDistricts = pPlanProps.NumDistricts
    For i = 0 To iNumberDistricts
      pDistrict = New esriDistGenPlan.DxDistrict
      pDistrict.DistrictNumber = i

      pQF = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
      pQF.WhereClause = "DIST_ID = " & i
      pQF.SubFields = "*"
      pCursor = pPlanGeog.Search(pQF, False)

      pFeat = pCursor.NextFeature()
      If pFeat Is Nothing Then
        If i = 0 Then
          pDistrict.Name = "Unassigned"
        Else
          pDistrict.Name = sPrefix & i
        End If
      Else
        Dim iNameFld As Integer = pFeat.Fields.FindField("DIST_NAME")
        ' A non-null DIST_NAME is used even for district 0, where it replaces "Unassigned".
        If Not IsDBNull(pFeat.Value(iNameFld)) Then
          pDistrict.Name = pFeat.Value(iNameFld)
        ElseIf i = 0 Then
          pDistrict.Name = "Unassigned"
        Else
          pDistrict.Name = sPrefix & i
        End If
      End If
      ' Releasing on each pass keeps only one cursor open at a time, and clearing the variable
      ' stops CleanUp from releasing it twice.
      System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
      pCursor = Nothing
      pPlan.Districts.AddDistrict(pDistrict)
    Next
  Else
    iNumberDistricts = pPlanProps.NumDistricts
    For i = 0 To iNumberDistricts
      pDistrict = New esriDistGenPlan.DxDistrict
      pDistrict.DistrictNumber = i
      If i = 0 Then
        pDistrict.Name = "Unassigned"
      Else
        pDistrict.Name = sPrefix & i
      End If
      pPlan.Districts.AddDistrict(pDistrict)
    Next
  End If

  pPlan.Districts.DistrictIDField = 2
  pPlan.Districts.DistrictNameField = 3

  GoTo CleanUp
ErrorHandler:
  MsgBox("Error in SetDistricts. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Set Districts")

CleanUp:
  ' Reached on both the normal and the error path; it releases a cursor left open when an error
  ' interrupts a pass.
  If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
  pCursor = Nothing
  pFeat = Nothing
  pQF = Nothing
  pDistrict = Nothing
End Sub

''' <summary>
''' Returns the extension named "Generic Districting Extension" through its IDxProperties interface,
''' or Nothing when pApp is Nothing or no such extension exists. If the found object lacks these
''' interfaces, the cast raises, the handler reports it and Nothing is returned.
''' </summary>
Public Function GetPlanProperties(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As pelvaVan.IDxProperties
  On Error GoTo ErrorHandler

  Dim pExt As ESRI.ArcGIS.esriSystem.IExtension
  Dim pDxExt As pelvaVan.IDxExtension
  Dim pDxProps As pelvaVan.IDxProperties

  If Not pApp Is Nothing Then
    pExt = pApp.FindExtensionByName("Generic Districting Extension")
    pDxExt = pExt
    If (Not pDxExt Is Nothing) Then
      pDxProps = pDxExt
    End If
    GetPlanProperties = pDxProps
    pDxProps = Nothing
    pDxExt = Nothing
    pExt = Nothing

  End If
  Exit Function

ErrorHandler:
  MsgBox("Error in GetPlanProperties. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Get Properties")
End Function

''' <summary>
''' Opens an in-memory one-to-many relationship, DX_TempJoin, that matches sJoinKeyFrom in
''' pTableJoinFrom to sJoinKeyTo in the standalone table's table. It then shows that relationship on
''' the standalone table as a left inner join, so only matching rows appear with the joined fields.
''' ClearJoinTable removes the join.
''' </summary>
Public Sub JoinTables(ByRef pTableJoinFrom As ESRI.ArcGIS.Geodatabase.ITable, ByVal sJoinKeyFrom As String, ByRef pStandAloneTable As ESRI.ArcGIS.Carto.IStandaloneTable, ByVal sJoinKeyTo As String)
  Try

    ' Join these two tables.
    Dim pRelationshipClassFactory As ESRI.ArcGIS.Geodatabase.IMemoryRelationshipClassFactory
    pRelationshipClassFactory = New ESRI.ArcGIS.Geodatabase.MemoryRelationshipClassFactory

    Dim pTableJoinTo As ESRI.ArcGIS.Geodatabase.ITable
    pTableJoinTo = pStandAloneTable.Table

    Dim pRelationshipClass As ESRI.ArcGIS.Geodatabase.IRelationshipClass
    pRelationshipClass = pRelationshipClassFactory.Open("DX_TempJoin", pTableJoinFrom, sJoinKeyFrom, pTableJoinTo, sJoinKeyTo, "Forward", "Backward", ESRI.ArcGIS.Geodatabase.esriRelCardinality.esriRelCardinalityOneToMany)

    Dim pDisplayRelationshipClass As ESRI.ArcGIS.Carto.IDisplayRelationshipClass
    pDisplayRelationshipClass = pStandAloneTable
    pDisplayRelationshipClass.DisplayRelationshipClass(pRelationshipClass, ESRI.ArcGIS.Geodatabase.esriJoinType.esriLeftInnerJoin)

    ' Release the objects to free resources.
    pRelationshipClassFactory = Nothing
    pTableJoinTo = Nothing
    pRelationshipClass = Nothing
    pDisplayRelationshipClass = Nothing

  Catch ex As Exception
    MsgBox(Err.Number & " " & Err.Description)
  End Try
End Sub

Public Sub ClearJoinTable(ByRef pStandAloneTable As ESRI.ArcGIS.Carto.IStandaloneTable)
  Try
    Dim pDisplayRelationshipClass As ESRI.ArcGIS.Carto.IDisplayRelationshipClass
    pDisplayRelationshipClass = pStandAloneTable
    ' Passing Nothing as the relationship class drops the displayed join.
    pDisplayRelationshipClass.DisplayRelationshipClass(Nothing, ESRI.ArcGIS.Geodatabase.esriJoinType.esriLeftInnerJoin)

    pDisplayRelationshipClass = Nothing
  Catch ex As Exception
    MsgBox(Err.Number & " " & Err.Description)
  End Try
End Sub

''' <summary>
''' Creates the document when it is Nothing (the parameter is ByRef, so the caller gets it) and
''' appends an element named sNodeName. If the document already has a root, AppendChild raises, and
''' with no handler here the exception reaches the caller.
''' </summary>
Public Sub InitializeColorsXMLDOC(ByRef oXML As System.Xml.XmlDocument, ByVal sNodeName As String)
  If oXML Is Nothing Then
    oXML = New System.Xml.XmlDocument
  End If

  Dim oNode As System.Xml.XmlElement
  oNode = oXML.CreateElement(sNodeName, "")
  oXML.AppendChild(oNode)

End Sub

''' <summary>
''' Adds a color element to the first singlecolor element when bSingle is True, and otherwise to the
''' first symbolcolors element. Example: nID 4 with RGB 255, 128, 0 adds a color with id 4, red 255,
''' green 128 and blue 0. Returns False after a message when the parent is missing or any step
''' fails.
''' </summary>
Public Function InsertColorNode(ByRef pXML As System.Xml.XmlDocument, ByVal nID As Integer, ByRef pColor As ESRI.ArcGIS.Display.IRgbColor, ByVal bSingle As Boolean) As Boolean
  On Error GoTo ErrorHandler
  Dim oNodeList As System.Xml.XmlNodeList
  If bSingle = True Then
    oNodeList = pXML.GetElementsByTagName("singlecolor", "")
  Else
    oNodeList = pXML.GetElementsByTagName("symbolcolors", "")
  End If

  Dim oNode As Object
  Dim oParent As Object

  If oNodeList.Count > 0 Then
    oParent = oNodeList(0)
    oNode = pXML.CreateElement("color", "")
    oNode.setAttribute("id", nID.ToString)
    oNode.setAttribute("red", pColor.Red.ToString)
    oNode.setAttribute("green", pColor.Green.ToString)
    oNode.setAttribute("blue", pColor.Blue.ToString)

    oParent.appendChild(oNode)
  Else
    MsgBox("color node not found")
    Return False
  End If

  Return True

ErrorHandler:
  MsgBox("Error in InsertColorNode.", MsgBoxStyle.Information, "Insert Color Node")
End Function

Public Function GetPlanGeographyLayer(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pPlanProps As esriDistGenPlan.IPlanProperties) As ESRI.ArcGIS.Carto.IFeatureLayer
  On Error GoTo ErrorHandler
  '****************************************************************************************************
  ' Purpose: Get the Plan Geography Layer
  ' Inputs:      pApp: Application object
  '              pPlanProp: Plan Properties object
  ' Outputs: Plan Geography Layer object
  ' Dependencies: none
  '****************************************************************************************************

  Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
  Dim pMap As ESRI.ArcGIS.Carto.IMap
  Dim pLayer As ESRI.ArcGIS.Carto.ILayer
  Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
  Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
  Dim pDataSet As ESRI.ArcGIS.Geodatabase.IDataset
  Dim iLayer As Integer

  ' The running application is taken from the AppRef COM object; because pApp is ByRef, the
  ' caller's variable is set too.
  If pApp Is Nothing Then
    Dim pAppRef As Object
    pAppRef = CreateObject("esriFramework.AppRef")
    pApp = pAppRef
  End If
  pMxDoc = pApp.Document
  
  pMap = pMxDoc.FocusMap

  GetPlanGeographyLayer = Nothing
  
  ' Only top-level layers are checked, so a layer inside a group layer is missed. The first
  ' feature layer whose dataset name matches PlanGeogTable, ignoring case, is returned; otherwise
  ' the result is Nothing.
  For iLayer = 0 To pMap.LayerCount - 1
    pLayer = pMap.Layer(iLayer)
    If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
      pFeatLayer = pLayer
      pFeatClass = pFeatLayer.FeatureClass

      If Not pFeatClass Is Nothing Then
        pDataSet = pFeatClass

        If UCase(pDataSet.Name) = UCase(pPlanProps.PlanGeogTable) Then
          GetPlanGeographyLayer = pFeatLayer
          Exit For
        End If
      End If
    End If
  Next
  GoTo CleanUp

ErrorHandler:
  MsgBox("Error in GetPlanGeographyLayer.", vbInformation, "Plan Geography Layer")

CleanUp:
  pMxDoc = Nothing
  pMap = Nothing
  pFeatClass = Nothing
  pDataSet = Nothing
  pLayer = Nothing
  pFeatLayer = Nothing

End Function


' Write a line to the log file
Public Function Write2Log(ByRef s As String)
  ' Appends a line of the form month/day/year hours:minutes:seconds text to DistExtension.log in
  ' InitMain.g_LogHome, but only when InitMain.g_bDebug is True; SetAppHome is called first on
  ' every call. Every failure is swallowed, so logging never raises.
  On Error GoTo ErrorHandler
  Dim iFile As Integer
  Dim sLogFile As String
  Call InitMain.SetAppHome()
  If InitMain.g_bDebug = True Then
    sLogFile = InitMain.g_LogHome & "\DistExtension.log"
    If Not System.IO.File.Exists(sLogFile) Then
      System.IO.File.CreateText(sLogFile).Close()
    End If
    iFile = FreeFile()
    FileOpen(iFile, sLogFile, OpenMode.Append)
    PrintLine(iFile, VB6.Format(Today, "mm/dd/yyyy") & " " & VB6.Format(TimeOfDay, "hh:mm:ss") & " " & s)
    FileClose(iFile)
  End If
  Exit Function
ErrorHandler:
  Exit Function

End Function

''' <summary>
''' Deletes the two ArcCatalog cache files under APPDATA when they were last accessed before the
''' install date and time stored in the registry. Example: an install at 10:00 and a last access at
''' 09:30 give Compare -1, so the file is deleted; an access at 10:00 or later keeps the file.
''' </summary>
Public Sub cleanUpGXcacheFiles()
  Try
    Dim sDate As String = RegRead(Microsoft.Win32.Registry.LocalMachine, "Software\Districting For ArcGIS", "InstallDate")
    Dim sTime As String = RegRead(Microsoft.Win32.Registry.LocalMachine, "Software\Districting For ArcGIS", "InstallTime")
    ' Runs when either value exists; if the joined text does not form a date, CDate raises and the
    ' Catch shows its message.
    If Not (IsNothing(sDate)) Or Not (IsNothing(sTime)) Then
      Dim dtInstallTime As DateTime = CDate(sDate + " " + sTime)
      If (Not IsNothing(dtInstallTime)) Then

        ' CR 7078 ArcCatalog special characters
        Dim sArcGISCache As String = System.Environment.GetEnvironmentVariable("APPDATA") + "\ESRI\Desktop10.0\ArcCatalog"
        Dim gxObjFactCacheFile As String = sArcGISCache + "\GxObjFactCache.dat"
        Dim GxDBFactCacheFile As String = sArcGISCache + "\GxDBFactCache.dat"

        If (System.IO.File.Exists(gxObjFactCacheFile)) Then
          ' The comparison uses last access time, not last write time.
          Dim dtLstMdf_gxObjFact As DateTime = System.IO.File.GetLastAccessTime(gxObjFactCacheFile)
          Dim resLsttMdfInst_gxObjFact As Integer
          resLsttMdfInst_gxObjFact = DateTime.Compare(dtLstMdf_gxObjFact, dtInstallTime)
          If (resLsttMdfInst_gxObjFact = -1) Then
            System.IO.File.Delete(gxObjFactCacheFile)
          End If
        End If
        If (System.IO.File.Exists(GxDBFactCacheFile)) Then
          Dim dtLstMdf_GxDBFact As DateTime = System.IO.File.GetLastAccessTime(GxDBFactCacheFile)
          Dim resLsttMdfInst_GxDBFact As Integer
          resLsttMdfInst_GxDBFact = DateTime.Compare(dtLstMdf_GxDBFact, dtInstallTime)
          If (resLsttMdfInst_GxDBFact = -1) Then
            System.IO.File.Delete(GxDBFactCacheFile)
          End If
        End If

      End If
    End If
  Catch ex As Exception
    MsgBox("Error in Cleaning gx object Cache Files!", MsgBoxStyle.OkOnly, "Districting")
  End Try
End Sub

''' <summary>
''' Opens SubKey read-only and returns the value, passing its kind back through ReturnedValueType;
''' the Using block closes the key. Any exception, such as a missing subkey (OpenSubKey gives
''' Nothing) or a missing value (GetValueKind raises), yields defaultValue, which is Nothing when
''' not given.
''' </summary>
Public Function RegRead(ByVal hKey As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal ValueName As String, Optional ByVal defaultValue As Object = Nothing, Optional ByRef ReturnedValueType As Object = Nothing) As Object
  Try
    Using VBRKey As Microsoft.Win32.RegistryKey = hKey.OpenSubKey(SubKey)
      ReturnedValueType = VBRKey.GetValueKind(ValueName)
      Return VBRKey.GetValue(ValueName)
    End Using
  Catch
    If IsNothing(defaultValue) Then
      Return Nothing
    Else
      Return defaultValue
    End If
  End Try
End Function

End Module
