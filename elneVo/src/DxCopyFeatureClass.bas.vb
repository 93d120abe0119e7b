Imports System.Security
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem


Module DxCopyFeatureClass

    ''' <summary>
    ''' Copies every feature of sInFClassName into a new class sOutFClassName in the data workspace
    ''' inside one edit session, then renames and re-registers the new class and grants rights;
    ''' returns True on success, or False after an error message.
    ''' </summary>
    Public Function CopyFeatureClass(ByVal sInFClassName As String, ByVal sOutFClassName As String, ByVal sPlanName As String) As Boolean

        On Error GoTo ErrHandler

        Dim pPCWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pPCFeatWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        pPCWorkspace = InitMain.g_DxAdmin.GetDxDataWorkspace()
        pPCFeatWorkspace = pPCWorkspace
        Dim pWorkspaceEdit As ESRI.ArcGIS.Geodatabase.IWorkspaceEdit
        Dim pPCFeatClass1 As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pPCFeatClass2 As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pPCFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pClone As ESRI.ArcGIS.esriSystem.IClone
        Dim pNewClone As ESRI.ArcGIS.esriSystem.IClone

        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pInsertCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeatureBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
        Dim lfields As Integer


        ' StartEditing(True) enables undo, and the edit operation groups the work so the handler
        ' can abort it.
        pWorkspaceEdit = pPCWorkspace
        pWorkspaceEdit.StartEditing(True)
        pWorkspaceEdit.StartEditOperation()

        pPCFeatClass1 = pPCFeatWorkspace.OpenFeatureClass(sInFClassName)

        pClone = pPCFeatClass1.Fields
        ' The new class gets a cloned copy of the input fields, so both share the same field
        ' order; it keeps the input CLSID, a simple feature type and SHAPE as its geometry field.
        pNewClone = pClone.Clone()

        pPCFeatClass2 = pPCFeatWorkspace.CreateFeatureClass(sOutFClassName, pNewClone _
                                                            , pPCFeatClass1.CLSID, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")

        ' Nothing as the filter returns all features; False gives a non-recycling cursor, so each
        ' feature is its own object.
        pPCFeatCursor = pPCFeatClass1.Search(Nothing, False)
        pFeature = pPCFeatCursor.NextFeature

        ' True makes this a buffered insert cursor.
        pInsertCursor = pPCFeatClass2.Insert(True)

        Do Until pFeature Is Nothing
            pFeatureBuffer = pPCFeatClass2.CreateFeatureBuffer()

            pFeatureBuffer.Shape = pFeature.Shape

            ' Besides the shape, only the values at field indices 1 and 2 are copied; the shared
            ' field order keeps the indices aligned, and other fields keep their default values.
            For lfields = 1 To 2
                pFeatureBuffer.Value(lfields) = pFeature.Value(lfields)
            Next lfields


            pInsertCursor.InsertFeature(pFeatureBuffer)

            pFeature = pPCFeatCursor.NextFeature
        Loop

        'update the mcuid clsid and model name
        Dim pCUID As ESRI.ArcGIS.esriSystem.IUID
        pCUID = New ESRI.ArcGIS.esriSystem.UID
        ' Class extension CLSID handed to UpdateClassSchema for the new class.
        pCUID.Value = "{31364B7B-4FBE-4174-A71D-613623B124BE}"

        ' Sets the new class's alias to sPlanName and its model name to PlanGeography.
        UpdateClassSchema(pPCFeatWorkspace, sOutFClassName, sPlanName, "PlanGeography", pCUID)
        'Grant permission to all users
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pDSName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
        Dim pName2 As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim pSqlPriv As ESRI.ArcGIS.Geodatabase.ISQLPrivilege

        pDataset = pPCFeatClass2
        pDSName = pDataset.FullName
        pName2 = pDSName

        If pName2 Is Nothing Then
        Else

            ' Privileges are granted only when the dataset name supports ISQLPrivilege; otherwise
            ' the copy still succeeds with no grant.
            If TypeOf pName2 Is ISQLPrivilege Then
                pSqlPriv = pName2
                ' Grants select, update, insert and delete to dx_user_role; False means the role
                ' cannot pass them on.
                pSqlPriv.Grant("dx_user_role", esriSQLPrivilege.esriSelectPrivilege Or esriSQLPrivilege.esriUpdatePrivilege Or esriSQLPrivilege.esriInsertPrivilege Or esriSQLPrivilege.esriDeletePrivilege, False)
            End If
        End If

        pWorkspaceEdit.StopEditOperation()
        ' StopEditing(True) saves the edits.
        pWorkspaceEdit.StopEditing(True)

        CopyFeatureClass = True

        GoTo CleanUp

ErrHandler:
        MsgBox("Error in CopyFeatureClass Function. " & Err.Number & " " & Err.Description, MsgBoxStyle.Information, "esriDistDBM")
        CopyFeatureClass = False
        ' If editing is still active, the open operation is aborted and the session is stopped
        ' without saving.
        If Not pWorkspaceEdit Is Nothing Then
            If pWorkspaceEdit.IsBeingEdited() Then
                pWorkspaceEdit.AbortEditOperation()
                pWorkspaceEdit.StopEditing(False)
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

' Reached on both paths; releasing the cursors' COM objects frees them now instead of waiting for
' garbage collection.
CleanUp:
        If pInsertCursor Is Nothing = False Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pInsertCursor)
        End If
        If pPCFeatCursor Is Nothing = False Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pPCFeatCursor)
        End If
        pPCWorkspace = Nothing
        pPCFeatWorkspace = Nothing
        pWorkspaceEdit = Nothing
        pPCFeatClass1 = Nothing
        pPCFeatClass2 = Nothing
        pClone = Nothing
        pNewClone = Nothing
        pPCFeatCursor = Nothing
        pFeature = Nothing
        pInsertCursor = Nothing
        pFeatureBuffer = Nothing
        pCUID = Nothing
    End Function
    'copy of public function UpdateClassSchema in dxsag
    Private Sub UpdateClassSchema(ByRef pFeatws As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByRef sFCName As String, ByRef sAliasName As String, ByRef sModelName As String, ByRef pCUID As ESRI.ArcGIS.esriSystem.IUID)
        ' Reopens the class by name and alters its alias, its model name and, when pCUID is given,
        ' its class extension CLSID with no extension properties.
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pobjCls As ESRI.ArcGIS.Geodatabase.IObjectClass
        Dim pCSEdit As ESRI.ArcGIS.Geodatabase.IClassSchemaEdit
        Dim pSchemaLock As ESRI.ArcGIS.Geodatabase.ISchemaLock

        pTable = pFeatws.OpenFeatureClass(sFCName)
        pobjCls = pTable
        pCSEdit = pobjCls
        pSchemaLock = pobjCls

        pCSEdit.AlterAliasName(sAliasName)
        pCSEdit.AlterModelName(sModelName)
        If Not pCUID Is Nothing Then
            pCSEdit.AlterClassExtensionCLSID(pCUID, Nothing)
        End If

    End Sub
End Module
