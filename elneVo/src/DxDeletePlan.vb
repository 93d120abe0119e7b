' Removes one plan's database objects, optionally its plan_data record, and its folder under
' g_PlanHome. DeletePlanById drives the steps; the private lookups read plan_data through the
' shared dt field while g_conDxData is connected.
Imports ESRI.ArcGIS.Geodatabase

Module DxDeletePlan

    Private dt As DataTable

    ''' <summary>
    ''' Object names come from the plan id, e.g. plan_id 7 gives dxdata.dxstats_7, dxdata.dxplan_7
    ''' and dxdata.dxgeog_7. The view and table drops ignore errors, so a plan missing some objects
    ''' can still be removed.
    ''' </summary>
    Public Function DeletePlanById(ByRef plan_id As Integer, ByRef keep_plan_record As Boolean) As Boolean
        Dim sSQL As String
        Dim view_name As String
        Dim plan_table As String
        Dim GeogTableName As String
        Dim sGroupName As String
        Dim pWS As IWorkspace
        Dim pFeatureClassName As IFeatureClassName
        Dim pDatasetName As IDatasetName
        Dim pFeatureWorkspaceMgr As IFeatureWorkspaceManage
        Dim pWSName As IWorkspaceName
        Dim pDS As IDataset

        g_conDxData.Connect()

        view_name = "dxdata.dxstats_" & plan_id
        plan_table = "dxdata.dxplan_" & plan_id
        GeogTableName = "dxdata.dxgeog_" & plan_id

        sGroupName = GetPlanGroupName(plan_id)

        g_conDxData.ExecuteIgnoreErrors("drop view " & view_name)
        g_conDxData.ExecuteIgnoreErrors("drop table " & plan_table)

        'Delete feature class
        pWS = g_DxAdmin.GetDxDataWorkspace()
        pFeatureClassName = New FeatureClassName
        pDatasetName = pFeatureClassName
        pDS = pWS
        pWSName = pDS.FullName
        pDatasetName.WorkspaceName = pWSName
        pDatasetName.Name = GeogTableName
        pFeatureWorkspaceMgr = pWS
        ' The feature class is deleted by name only when it exists, so a plan without geography
        ' raises no error here.
        If CType(pWS, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, GeogTableName) Then
            pFeatureWorkspaceMgr.DeleteByName(pDatasetName)
        End If


        Dim sPlan As String
        Dim sPath As String
        ' The plan name is read before the plan_data row may be deleted; afterwards the lookup
        ' would find no row.
        sPlan = GetPlanName((plan_id))
        sPath = IO.Path.Combine(g_PlanHome, sPlan)
        If Not keep_plan_record Then
            sSQL = "delete from plan_data where plan_id = " & plan_id
            g_conDxData.ExecuteSql(sSQL)
        End If
       

        g_conDxData.Disconnect()

        'Delete physical plan directory
        On Error Resume Next
        ' Because of the On Error Resume Next above, a folder that cannot be removed still lets
        ' the method return True; an empty plan name skips the delete.
        If sPlan <> "" AndAlso IO.Directory.Exists(sPath) Then
            IO.Directory.Delete(sPath, True)
        End If

        Return True

    End Function
    Private Function GetPlanGroupName(ByRef plan_id As Integer) As String
        Dim sSQL As String


        sSQL = "select plan_group_name from plan_data where plan_id = " & plan_id
        dt = g_conDxData.ExecuteSql(sSQL)
        If dt.Rows.Count <> 0 Then
            GetPlanGroupName = CStr(dt.Rows(0).Item("plan_group_name"))
        Else
            GetPlanGroupName = "ERROR"
        End If

        dt = Nothing

    End Function
    Private Function GetPlanName(ByRef plan_id As Integer) As String
        Dim sSQL As String

        sSQL = "select plan_name from plan_data where plan_id = " & plan_id
        dt = g_conDxData.ExecuteSql(sSQL)
        If dt.Rows.Count <> 0 Then
            GetPlanName = CStr(dt.Rows(0).Item("plan_name"))
        Else
            GetPlanName = "ERROR"
        End If

        dt = Nothing

    End Function


End Module
