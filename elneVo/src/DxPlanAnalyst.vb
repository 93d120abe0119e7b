' Compares two district plans that share one source geography and leaves the results as database
' objects. ComparePlans first runs SetTableMembers, which checks that both plans use the same
' geography and fills the table-name fields. Under a progress dialog it then drops the previous
' result objects and builds a raw table of level-4 ids with each plan's district. From that table
' it derives a table of ids placed differently by the two plans, plus a statistics view grouped by
' plan and district. GetCompareCandidates lists plans that could be compared with a given one.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports System.Xml
Imports ESRI.ArcGIS.Geodatabase
''' <summary>
''' Registered under a COM ProgId, so callers can create it by name as well as through .NET.
''' </summary>
<System.Runtime.InteropServices.ProgId("DxPlanAnalyst_NET.DxPlanAnalyst")> Public Class DxPlanAnalyst

    ''' <summary>
    ''' True only when the constructor opened g_conDxUser itself, so Class_Terminate_Renamed closes
    ''' only a connection this instance opened.
    ''' </summary>
    Private m_DisconnectDbOnExport As Boolean
    Private m_NumRecords As Integer
    ''' <summary>
    ''' Scratch result table shared by every query method; each one overwrites it and sets it to
    ''' Nothing when done.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Progress objects are rebuilt by InitStatusBar on each ComparePlans call; m_pProgDialog and
    ''' m_pStepProg refer to one dialog through two interfaces.
    ''' </summary>
    Private m_pProgfact As IProgressDialogFactory
    Private m_pProgDialog As IProgressDialog2
    Private m_pStepProg As IStepProgressor
    Private m_pTrackCancel As ITrackCancel

    ''' <summary>
    ''' Geography settings copied from the first dx_sag_listing row; m_State becomes the schema
    ''' prefix of the cross-reference table.
    ''' </summary>
    Private m_State As String
    Private m_SgTable As String
    Private m_SaTable As String
    Private m_DxSgPcXrefTable As String
    Private m_InPlanName As String
    Private m_InPlanTable As String
    Private m_InPlanGeogTable As String
    Private m_CompPlanName As String
    Private m_CompPlanTable As String
    Private m_CompPlanGeogTable As String
    ''' <summary>
    ''' Names of the three result objects, each qualified with the schema returned by GetNTUserID,
    ''' so each user keeps their own set.
    ''' </summary>
    Private m_DxPCompIds As String
    Private m_DxPCompStats As String
    Private m_DxPCompRaw As String

    ''' <summary>
    ''' Returns "id:name" strings for plans with the same sg_name_id as plan_id and a status other
    ''' than 'A', leaving out plan_id itself. For example, plan 7 with siblings 7 and 9 gives one
    ''' entry, "9:" followed by plan 9's name. The list is empty when nothing matches, and the
    ''' connection is left open.
    ''' </summary>
    Public Function GetCompareCandidates(ByRef plan_id As Integer) As ArrayList
        Dim sql As String, i As Integer
        Dim out_plan_id As Integer
        Dim out_plan_name As String
        Dim al_out As New ArrayList
        g_conDxData.Connect()
        sql = "select plan_id,plan_name from plan_data where sg_name_id = ( "
        sql = sql & "select sg_name_id from plan_data "
        ' If plan_id has no plan_data row, the subquery yields no value and the outer query
        ' returns nothing.
        sql = sql & "where plan_id = " & plan_id & " ) and plan_status <> 'A' "
        Me.dt = g_conDxData.ExecuteSql(sql)
        If dt.Rows.Count > 0 Then
            For i = 0 To dt.Rows.Count - 1
                out_plan_id = CInt(dt.Rows(i).Item(0))
                out_plan_name = CStr(dt.Rows(i).Item(1))
                If out_plan_id <> plan_id Then
                    al_out.Add(CStr(out_plan_id) & ":" & out_plan_name)
                End If
            Next
        End If
        dt = Nothing
        Return al_out
    End Function

    ''' <summary>
    ''' Returns Nothing when the geography check fails, after SetTableMembers has already shown the
    ''' message. Otherwise it returns the names of the result objects and source tables. The order
    ''' matters: old objects are dropped before the create statements run, and the raw table must
    ''' exist before the ids table and the view read it.
    ''' </summary>
    Public Function ComparePlans(ByRef in_plan_id As Integer, ByRef compare_plan_id As Integer) As IPropertySet2

        If Not SetTableMembers(in_plan_id, compare_plan_id) Then Return Nothing

        InitStatusBar()
        m_pProgDialog.ShowDialog()
        Try

        ' Three Step calls advance the bar across a range of 3.
        m_pStepProg.MaxRange = 3
        m_pStepProg.StepValue = 1
        m_pStepProg.Step()

        m_pStepProg.Message = "Analyzing plans " & m_InPlanName & " and " & m_CompPlanName
        DropPCompTables()

        CreatePCompRawTable()

        m_pStepProg.Message = "Creating a list of features from different districts"
        m_pStepProg.Step()
        CreatePCompIdsTable()

        m_pStepProg.Message = "Creating a plan comparison statistics table"
        m_pStepProg.Step()
        CreatePCompStatsView()

        Finally
            ' The dialog is hidden even when a statement throws; the exception then propagates,
            ' and no property set is returned.
            m_pProgDialog.HideDialog()
        End Try
        Dim pPropSet As IPropertySet2 = New PropertySet
        pPropSet.SetProperty("DX_PCOMP_IDS", m_DxPCompIds)
        pPropSet.SetProperty("DX_PCOMP_STATS", m_DxPCompStats)
        pPropSet.SetProperty("DX_PCOMP_RAW", m_DxPCompRaw)
        pPropSet.SetProperty("DX_SG", m_SgTable)
        pPropSet.SetProperty("DX_SA", m_SaTable)
        Return pPropSet

    End Function

    ''' <summary>
    ''' Builds a four-branch UNION that maps each plan row down to level-4 ids by following sg_p_id
    ''' parent links in the cross-reference table. Each branch starts at the level where the plan
    ''' row's sg_id sits. For example, a plan row pointing at a level-2 id is joined to its level-3
    ''' children and then to their level-4 children. Each result row carries v_PlanIndex as a
    ''' literal plan_id, together with the plan's dist_id.
    ''' </summary>
    Private Function GetBlockIdsSql(ByRef v_PlanIndex As String, _
        ByRef v_PlanTable As String, _
        ByRef v_DxSgPcXrefTable As String) As String


        Dim sql As String
        sql = " select "
        sql = sql & "l4.sg_id, " & v_PlanIndex & " as plan_id, p.dist_id "
        sql = sql & "from "
        sql = sql & v_DxSgPcXrefTable & " l1, "
        sql = sql & v_DxSgPcXrefTable & " l2, "
        sql = sql & v_DxSgPcXrefTable & " l3, "
        sql = sql & v_DxSgPcXrefTable & " l4, "
        sql = sql & v_PlanTable & " p "
        sql = sql & "where "
        sql = sql & "  l4.sg_p_id = l3.sg_id and "
        sql = sql & "  l3.sg_p_id = l2.sg_id and "
        sql = sql & "  l2.sg_p_id = l1.sg_id and "
        sql = sql & "  l1.sum_level = 1 and "
        sql = sql & "  l2.sum_level = 2 and "
        sql = sql & "  l3.sum_level = 3 and "
        sql = sql & "  l4.sum_level = 4 and "
        sql = sql & "  l1.sg_id = p.sg_id  "
        ' Branch for plan rows that point at level-2 ids; UNION also removes duplicate rows across
        ' branches.
        sql = sql & "union select   "
        sql = sql & "l4.sg_id, " & v_PlanIndex & " as plan_id, p.dist_id "
        sql = sql & "from "
        sql = sql & v_DxSgPcXrefTable & " l2, "
        sql = sql & v_DxSgPcXrefTable & " l3, "
        sql = sql & v_DxSgPcXrefTable & " l4, "
        sql = sql & v_PlanTable & " p "
        sql = sql & "where "
        sql = sql & "  l4.sg_p_id = l3.sg_id and "
        sql = sql & "  l3.sg_p_id = l2.sg_id and "
        sql = sql & "  l2.sum_level = 2 and "
        sql = sql & "  l3.sum_level = 3 and "
        sql = sql & "  l4.sum_level = 4 and "
        sql = sql & "  l2.sg_id = p.sg_id  "
        sql = sql & "union select "
        sql = sql & "l4.sg_id, " & v_PlanIndex & " as plan_id, p.dist_id "
        sql = sql & "from "
        sql = sql & v_DxSgPcXrefTable & " l3, "
        sql = sql & v_DxSgPcXrefTable & " l4, "
        sql = sql & v_PlanTable & " p "
        sql = sql & "where "
        sql = sql & "  l4.sg_p_id = l3.sg_id and "
        sql = sql & "  l3.sum_level = 3 and "
        sql = sql & "  l4.sum_level = 4 and "
        sql = sql & "  l3.sg_id = p.sg_id  "
        ' Level-4 plan rows are already leaves, so they map to themselves.
        sql = sql & "union select "
        sql = sql & "l4.sg_id, " & v_PlanIndex & " as plan_id, p.dist_id "
        sql = sql & "from "
        sql = sql & v_DxSgPcXrefTable & " l4, "
        sql = sql & v_PlanTable & " p "
        sql = sql & "where "
        sql = sql & "  l4.sum_level = 4 and "
        sql = sql & "  l4.sg_id = p.sg_id  "
        Return sql
    End Function

    ''' <summary>
    ''' Failures are ignored so that a first run, when none of the objects exist yet, can continue.
    ''' CASCADE CONSTRAINTS also drops constraints that refer to the tables.
    ''' </summary>
    Private Sub DropPCompTables()
        Dim sql As String
        sql = "drop table " & m_DxPCompIds & " cascade constraints"
        g_conDxUser.ExecuteIgnoreErrors(sql)
        sql = "drop view " & m_DxPCompStats
        g_conDxUser.ExecuteIgnoreErrors(sql)
        sql = "drop table " & m_DxPCompRaw & " cascade constraints"
        g_conDxUser.ExecuteIgnoreErrors(sql)

    End Sub

    ''' <summary>
    ''' Fills every table-name field and returns True only if all listing rows agree on state,
    ''' source table and summary table, compared case-insensitively. When both plans share one
    ''' sg_name_id, the IN query returns a single row. Plan tables follow a pattern: plan 12 gives
    ''' dxdata.dxplan_12.
    ''' </summary>
    Private Function SetTableMembers(ByRef in_plan_id As Integer, ByRef compare_plan_id As Integer) As Boolean
        Dim sql As String
        Dim pb_sg As Boolean = True
        Dim pst_state_0 As String
        Dim pst_sg_table_name_0 As String
        Dim pst_sa_table_name_0 As String
        Dim i As Integer
        g_conDxData.Connect()

        m_InPlanName = GetPlanName(in_plan_id)
        m_InPlanTable = "dxdata.dxplan_" & in_plan_id
        m_InPlanGeogTable = "dxdata.dxgeog_" & in_plan_id

        m_CompPlanName = GetPlanName(compare_plan_id)
        m_CompPlanTable = "dxdata.dxplan_" & compare_plan_id
        m_CompPlanGeogTable = "dxdata.dxgeog_" & compare_plan_id

        'Have they chosen plans with EXACTLY the same source geography?
        sql = "select sg_state, sg_table_name, sa_table_name "
        sql = sql & "from dx_sag_listing where sg_name_id in ( "
        sql = sql & "select sg_name_id from plan_data "
        sql = sql & "where plan_id = " & in_plan_id & " or plan_id = " & compare_plan_id & ") "
        Me.dt = g_conDxData.ExecuteSql(sql)

        ' A nonzero row count converts to True.
        If dt.Rows.Count Then
            'initialize variable for SAG name
            pst_state_0 = dt.Rows(0).Item(0)
            pst_sg_table_name_0 = dt.Rows(0).Item(1)
            pst_sa_table_name_0 = dt.Rows(0).Item(2)

            For i = 0 To dt.Rows.Count - 1
                If StrComp(pst_state_0, dt.Rows(i).Item(0), CompareMethod.Text) <> 0 Then
                    pb_sg = False
                End If
                If StrComp(pst_sg_table_name_0, dt.Rows(i).Item(1), CompareMethod.Text) <> 0 Then
                    pb_sg = False
                End If
                If StrComp(pst_sa_table_name_0, dt.Rows(i).Item(2), CompareMethod.Text) <> 0 Then
                    pb_sg = False
                End If
            Next i
            dt = Nothing
            g_conDxData.Disconnect()
            ' The fields are set even when the rows disagree; the False return stops ComparePlans
            ' before they are used.
            m_State = pst_state_0
            m_SgTable = pst_sg_table_name_0
            m_SaTable = pst_sa_table_name_0
            If Not pb_sg Then
                MsgBox("Error: Plan source geography does not match", MsgBoxStyle.Exclamation, "esriDistDBM - DxPlanAnalyst")
            End If
        Else
            pb_sg = False
            MsgBox("Error: Unable to retrieve plan source geography information", MsgBoxStyle.Exclamation, "esriDistDBM - DxPlanAnalyst")
        End If

        m_DxSgPcXrefTable = m_State & ".dx_sgpc_xref"

        Dim pst_user As String
        pst_user = GetNTUserID()
        m_DxPCompIds = pst_user & ".DX_PCOMP_IDS"
        m_DxPCompStats = pst_user & ".DX_PCOMP_STATS"
        m_DxPCompRaw = pst_user & ".DX_PCOMP_RAW"
        Return pb_sg
    End Function

    ''' <summary>
    ''' Returns the first matching plan_name, or "Unknown" when the plan has no row; it reuses the
    ''' shared dt.
    ''' </summary>
    Private Function GetPlanName(ByRef plan_id As Integer) As String
        Dim sql, res As String
        sql = "select plan_name from plan_data where plan_id = " & plan_id
        dt = g_conDxData.ExecuteSql(sql)
        If dt.Rows.Count Then
            res = dt.Rows(0).Item(0)
        Else
            res = "Unknown"
        End If
        dt = Nothing
        Return res
    End Function

    ''' <summary>
    ''' The raw table holds distinct (sg_id, plan_id, dist_id) rows, so counting per (sg_id,
    ''' dist_id) shows how many plans gave that id that district. Take sg 100. If both plans put it
    ''' in district 3, the count is 2 and it is excluded. If the districts are 3 and 5, each group
    ''' counts 1, and DISTINCT keeps 100 once. An id covered by only one plan is also kept.
    ''' </summary>
    Private Sub CreatePCompIdsTable()
        Dim sql As String
        sql = "create table " & m_DxPCompIds & " as "
        sql = sql & " select distinct(sg_id) "
        sql = sql & " from " & m_DxPCompRaw
        sql = sql & " group by sg_id, dist_id"
        sql = sql & " having count(plan_id) = 1"
        g_conDxUser.Execute(sql)
        ' Indexed on sg_id for lookups against the changed-id list.
        sql = "create index " & m_DxPCompIds & "_idx on " & m_DxPCompIds & " (sg_id)"
        g_conDxUser.Execute(sql)
    End Sub

    ''' <summary>
    ''' Tags plan rows 1 and 2 so one table holds both plans' level-4 assignments with columns
    ''' sg_id, plan_id and dist_id.
    ''' </summary>
    Private Sub CreatePCompRawTable()
        Dim sql As String
        Dim tbl_temp_1_sql As String
        Dim tbl_temp_2_sql As String
        'Calculate block ids for plan 1
        tbl_temp_1_sql = GetBlockIdsSql("1", m_InPlanTable, m_DxSgPcXrefTable)
        'Calculate block ids for plan 2
        tbl_temp_2_sql = GetBlockIdsSql("2", m_CompPlanTable, m_DxSgPcXrefTable)

        'Make plan comparison raw table
        sql = "create table " & m_DxPCompRaw & " as "
        sql = sql & tbl_temp_1_sql
        sql = sql & " union "
        sql = sql & tbl_temp_2_sql
        g_conDxUser.Execute(sql)

    End Sub

    ''' <summary>
    ''' Builds the select list from the var elements marked status='ON'. It uses the active plan's
    ''' variable sets, district caption and ideal population, or defaults from WriteXmlStatVars with
    ''' ideal population 1 and the caption "District". It then creates or replaces the view that
    ''' aggregates those expressions over the raw table per plan and district.
    ''' </summary>
    Private Sub CreatePCompStatsView()
        Dim sql As String

        Dim pXmlStatsDoc As New XmlDocument
        Dim statNodes As XmlNodeList
        Dim pst_sqlpart As String
        Dim pst_type As String
        Dim pl_ideal_pop As Integer
        Dim pst_view_varset_xml As String
        Dim pst_stats_sqlpart As String
        Dim pst_last_var As Integer
        Dim pst_sql As String
        Dim pst_out_view_name As String
        Dim pst_district As String

        If g_ActivePlan Is Nothing Then
            'Get statistic variables
            pst_view_varset_xml = WriteXmlStatVars.WriteXmlStatsNode()
            pl_ideal_pop = 1
            pst_district = "District"
        Else
            'Get statistic variables
            pst_view_varset_xml = g_ActivePlan.VarSetsXml()
            pst_district = g_ActivePlan.DistrictCaption
            ' A zero ideal population is replaced by 1, so a DEV expression never receives zero.
            If g_ActivePlan.IdealPop = 0 Then
                pl_ideal_pop = 1
            Else
                pl_ideal_pop = g_ActivePlan.IdealPop
            End If
        End If

        pXmlStatsDoc.LoadXml(pst_view_varset_xml)
        ' Matches var elements at any depth under the root.
        statNodes = pXmlStatsDoc.DocumentElement.SelectNodes(".//var[@status='ON']")
        pst_stats_sqlpart = ""

        For pst_last_var = 0 To statNodes.Count - 1
            pst_sqlpart = statNodes(pst_last_var).Attributes.GetNamedItem("sqlpart").Value
            pst_type = statNodes(pst_last_var).Attributes.GetNamedItem("type").Value
            If StrComp(pst_type, "DEV", CompareMethod.Text) = 0 Then
                pst_sqlpart = Replace(pst_sqlpart, "%IDEAL_POPULATION%", pl_ideal_pop)
            End If
            ' A comma follows every expression except the last; three variables a, b, c give " a,
            ' b, c".
            If pst_last_var = statNodes.Count - 1 Then
                pst_stats_sqlpart = pst_stats_sqlpart & " " & LCase(pst_sqlpart)
            Else
                pst_stats_sqlpart = pst_stats_sqlpart & " " & LCase(pst_sqlpart) & ","
            End If
        Next

        pst_sql = "select "
        ' Oracle RULE optimizer hint.
        pst_sql = pst_sql & "/*+ RULE */ "
        pst_sql = pst_sql & "pc.plan_id as plan" & " , "
        ' The district caption is used unquoted as the column alias.
        pst_sql = pst_sql & "pc.dist_id as " & pst_district & ", "
        pst_sql = pst_sql & pst_stats_sqlpart
        pst_sql = pst_sql & " from "
        pst_sql = pst_sql & m_SaTable & " sa, "
        pst_sql = pst_sql & m_SgTable & " sg, "
        pst_sql = pst_sql & m_DxPCompRaw & " pc"
        pst_sql = pst_sql & " where "
        pst_sql = pst_sql & "pc.sg_id = sg.sg_id and "
        pst_sql = pst_sql & "sg.sa_id = sa.sa_id "
        ' Only summary rows with a positive total are aggregated, and the view covers every raw
        ' row, not only the changed ids.
        pst_sql = pst_sql & "and sa.total > 0 "
        pst_sql = pst_sql & "group by "
        pst_sql = pst_sql & "pc.plan_id " & ", pc.dist_id "
        pst_sql = pst_sql & "order by "
        pst_sql = pst_sql & "pc.dist_id " & ", pc.plan_id "


        pst_out_view_name = m_DxPCompStats

        sql = "create or replace view " & pst_out_view_name & " as "
        sql = sql & pst_sql
        ' The statement is logged before it runs, so a failing statement still appears in the log.
        WriteLog.Write2Log(sql)
        g_conDxUser.Execute(sql)
    End Sub

    ''' <summary>
    ''' A new cancel tracker and dialog are created on each call; the dialog is created with parent
    ''' handle 0.
    ''' </summary>
    Private Sub InitStatusBar()
        m_pProgfact = New ProgressDialogFactory
        m_pTrackCancel = New CancelTracker
        m_pStepProg = m_pProgfact.Create(m_pTrackCancel, 0)
        m_pProgDialog = m_pStepProg
        m_pProgDialog.CancelEnabled = True
        m_pProgDialog.Animation = esriProgressAnimationTypes.esriProgressSpiral
        m_pProgDialog.Title = "Plan Analyst"
    End Sub

    ''' <summary>
    ''' Called from the constructor; it connects g_conDxUser only when it is not already connected.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        If g_conDxUser.IsConnected() Then
            m_DisconnectDbOnExport = False
        Else
            g_conDxUser.Connect()
            m_DisconnectDbOnExport = True
        End If

    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Releases the progress and table references, and disconnects only the connection this
    ''' instance opened.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Me.dt = Nothing
        Me.m_pProgfact = Nothing
        Me.m_pTrackCancel = Nothing
        Me.m_pStepProg = Nothing
        Me.m_pProgDialog = Nothing
        If Me.m_DisconnectDbOnExport Then
            g_conDxUser.Disconnect()
        End If

    End Sub
End Class
