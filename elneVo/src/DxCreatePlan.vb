' Creates a new plan from a filled plan properties object. It stamps the user's details, picks the
' next version number for the plan's group and series, builds a unique name and checks it, and
' draws an ID from a database sequence. It then creates a per-plan table and stats view, records
' the plan in plan_data and seeds the table with one row per source geography unit. CreateDxPlan
' runs these steps in order. The steps share the plan object, the connection, and a scratch SQL
' string and DataTable held in module fields, so each step reads what the earlier ones wrote.
Imports esriDistGenPlan


Module DxCreatePlan
    ''' <summary>
    ''' Scratch query text shared by most steps; each query overwrites it, and steps that read dt
    ''' set it back to Nothing afterwards.
    ''' </summary>
    Private sql As String
    Private dt As DataTable
    ''' <summary>
    ''' Set at the start of CreateDxPlan and read by every private step, so none of those steps can
    ''' run before it.
    ''' </summary>
    Private pObj As IPlanProperties
    ''' <summary>
    ''' Connection passed in by the caller; every query and DDL statement in this module runs
    ''' through it.
    ''' </summary>
    Private conRPMS As ConUtilADONET

    ''' <summary>
    ''' The plan series numbers stored in plan_data.plan_series and in the plan name.
    ''' </summary>
    Enum enumPlanSeries
        ''' <summary>
        ''' Stored as a number, and also used as the first character of the version part of the
        ''' name: Alternate_2 with version 7 gives the suffix 207.
        ''' </summary>
        Full = 0
        Alternate_1 = 1
        Alternate_2 = 2
        Alternate_3 = 3
    End Enum

    ''' <summary>
    ''' The version must be set before the name is built from it, and the ID before any table names.
    ''' The plan table must exist before InitPlanTable fills it. Returns False when the plan name is
    ''' already taken or the plan_data row is not written.
    ''' </summary>
    Public Function CreateDxPlan(ByRef PlanObject As IPlanProperties, ByRef conUtil As ConUtilADONET) As Boolean
        Dim retval As Boolean = False


        pObj = PlanObject
        conRPMS = conUtil

        ' User details come first because they need no database access. The version lookup only
        ' needs PlanGroupName and PlanSeries, which are already on the object.
        SetUserInfo()
        SetPlanVersion()
        ' A duplicate name stops here, before any sequence value, table or view is created.
        If Not SetPlanName() Then
            Return retval
        End If
        SetPlanID()
        SetTableNames()
        ' The table and view are created before the plan_data row is inserted, so they already
        ' exist if InsertPlanRecord returns False.
        CreateDxPlanTable()
        CreateDxStatsView()
        If Not InsertPlanRecord() Then
            Return retval
        End If
        InitPlanTable()

        dt = Nothing
        conRPMS = Nothing
        retval = True
        Return retval

    End Function
    ''' <summary>
    ''' Copies the logged-in user's details from InitMain.g_DxUserInfo; FullName and Section each
    ''' fill both a creator field and a user field.
    ''' </summary>
    Private Sub SetUserInfo()
        pObj.CreatedByName = InitMain.g_DxUserInfo.FullName
        pObj.CreatedByOrg = InitMain.g_DxUserInfo.Section
        pObj.UserName = InitMain.g_DxUserInfo.FullName
        pObj.UserAddress = InitMain.g_DxUserInfo.Address
        pObj.UserEmail = InitMain.g_DxUserInfo.Email
        pObj.UserFax = InitMain.g_DxUserInfo.FaxNumber
        pObj.UserOrg = InitMain.g_DxUserInfo.Section
        pObj.UserPhone = InitMain.g_DxUserInfo.PhoneNumber

    End Sub
    ''' <summary>
    ''' Builds &lt;group&gt;_&lt;series&gt;&lt;version&gt; and returns False, after a message box,
    ''' when plan_data already holds that name.
    ''' </summary>
    Private Function SetPlanName() As Boolean
        Dim retval As Boolean
        Dim StrVers As String

        '   set plan name
        If Len(CStr(pObj.PlanVersion)) < 2 Then
            StrVers = pObj.PlanSeries & "0" & pObj.PlanVersion
        Else
            StrVers = pObj.PlanSeries & pObj.PlanVersion
        End If
        pObj.PlanName = pObj.PlanGroupName & "_" & StrVers

        '   check to see if this plan name already exists in the database
        '   if it does prompt user for a different group name and exit
        sql = "select plan_name from plan_data where plan_name = '" & Replace(pObj.PlanName, "'", "''") & "'"
        dt = (conRPMS.ExecuteSql(sql))
        If dt.Rows.Count = 0 Then
            retval = True
        Else
            MsgBox("Error: Plan " & pObj.PlanName & " already exists in the database", MsgBoxStyle.Critical, "DxCreatePlan")

            retval = False
        End If
        dt = Nothing

        Return retval

    End Function
    ''' <summary>
    ''' Only series 0 to 3 get a new version; any other PlanSeries leaves PlanVersion unchanged. All
    ''' four cases call GetNextVersion the same way.
    ''' </summary>
    Private Sub SetPlanVersion()
        Dim series As Short = CShort(pObj.PlanSeries)
        Select Case series
            Case enumPlanSeries.Full
                pObj.PlanVersion = GetNextVersion(pObj.PlanGroupName, series)
            Case enumPlanSeries.Alternate_1
                pObj.PlanVersion = GetNextVersion(pObj.PlanGroupName, series)
            Case enumPlanSeries.Alternate_2
                pObj.PlanVersion = GetNextVersion(pObj.PlanGroupName, series)
            Case enumPlanSeries.Alternate_3
                pObj.PlanVersion = GetNextVersion(pObj.PlanGroupName, series)
        End Select
    End Sub
    ''' <summary>
    ''' Returns one more than the highest plan_version for the group and series. With no matching
    ''' rows, max() returns one NULL row, which IsNumeric rejects, so the first plan gets 1.
    ''' Existing versions 1, 2 and 4 give 5.
    ''' </summary>
    Private Function GetNextVersion(ByRef GroupName As String, ByRef series As Short) As Short
        Dim VersNum As Short

        sql = "select max(plan_version) from plan_data where " & _
            "plan_group_name = '" & Replace(GroupName, "'", "''") & "' and " & _
            "plan_series = " & series
        dt = (conRPMS.ExecuteSql(sql))
        If dt.Rows.Count <> 0 Then
            If IsNumeric(dt.Rows(0).Item(0)) Then
                VersNum = dt.Rows(0).Item(0) + 1
            Else
                VersNum = 1
            End If
        Else
            VersNum = 1
        End If
        dt = Nothing

        Return VersNum

    End Function
    ''' <summary>
    ''' Takes the next value of seq_plan_id from Oracle's dual table; each call consumes one
    ''' sequence value.
    ''' </summary>
    Private Function SetPlanID() As Boolean
        Dim retval As Boolean
        Dim PlanId As Integer

        sql = "select seq_plan_id.nextval from dual"
        dt = (conRPMS.ExecuteSql(sql))
        If dt.Rows.Count <> 0 Then
            PlanId = dt.Rows(0).Item(0)
            pObj.PlanID = PlanId
            retval = True
        Else
            MsgBox("Error: Unable to retrieve PlanId", MsgBoxStyle.Critical, "DxCreatePlan Module")
            retval = False
        End If
        dt = Nothing

        Return retval

    End Function
    ''' <summary>
    ''' Looks up the source geography and attribute table names in dx_sg and dx_sa by their IDs,
    ''' then derives the per-plan names from PlanID, so SetPlanID must run first. PlanID 42 gives
    ''' DXDATA.DXPLAN_42, DXDATA.DXGEOG_42 and DXDATA.DXSTATS_42. A missing lookup row shows a
    ''' message and returns False before the per-plan names are set.
    ''' </summary>
    Public Function SetTableNames() As Boolean
        Dim retval As Boolean

        '   Retrieve SG Table name from DX_SG based on sg id
        sql = "select sg_table_name from dx_sg where sg_name_id = " & pObj.CensusGeogID
        dt = (conRPMS.ExecuteSql(sql))
        If dt.Rows.Count <> 0 Then
            pObj.CensusGeogTable = dt.Rows(0).Item(0)
            retval = True
        Else
            MsgBox("Error: Unable to retrieve SG table name", MsgBoxStyle.Critical, "DxCreatePlan Module")
            retval = False
            Return retval
        End If

        '   Retrieve SA Table name from DX_SA based on sa id
        sql = "select sa_table_name from dx_sa where sa_name_id = " & pObj.CensusAttrID
        dt = (conRPMS.ExecuteSql(sql))
        If dt.Rows.Count <> 0 Then
            pObj.CensusAttrTable = dt.Rows(0).Item(0)
            retval = True
        Else
            MsgBox("Error: Unable to retrieve SA table name", MsgBoxStyle.Critical, "DxCreatePlan Module")
            retval = False
            Return retval
        End If

        pObj.PlanTable = "DXDATA.DXPLAN_" & pObj.PlanID
        pObj.PlanGeogTable = "DXDATA.DXGEOG_" & pObj.PlanID
        pObj.PlanStatsTable = "DXDATA.DXSTATS_" & pObj.PlanID

        dt = Nothing
        Return retval

    End Function
    ''' <summary>
    ''' Creates dxplan_&lt;PlanID&gt; keyed on sg_id, grants DML on it to dx_user_role and indexes
    ''' dist_id. The name has no schema, so the table goes into whatever schema the connection
    ''' resolves to.
    ''' </summary>
    Private Function CreateDxPlanTable() As Boolean
        Dim retval As Boolean = False
        Dim PlanTable As String
        Dim DDL As String
        Dim GrantDDL As String
        Dim DropDDL As String
        Dim IndexDDL As String

        PlanTable = "dxplan_" & pObj.PlanID
        GrantDDL = "grant select,insert,delete,update on " & PlanTable & " to dx_user_role"
        DropDDL = "drop table " & PlanTable & " cascade constraints"
        IndexDDL = "create index " & PlanTable & "_distid_idx on " & PlanTable & " (dist_id)"
        DDL = "create table " & PlanTable & "(" &
                "sg_id number(9), " &
                "dist_id number(9), " &
                "prop_id number(9), " &
                "lock_status char(1), " &
                "constraint pk_" & PlanTable & " primary key (sg_id) )"

        '   drop possible table and create new one
        conRPMS.ExecuteIgnoreErrors(DropDDL)
        ' The drop above ignores errors so that an absent table does not fail. Create, grant and
        ' index then run in that order because the grant and the index need the table.
        conRPMS.Execute(DDL)
        conRPMS.Execute(GrantDDL)
        conRPMS.Execute(IndexDDL)
        retval = True
        Return retval

    End Function
    ''' <summary>
    ''' Runs the view DDL supplied by InitMain.g_DxSql, then grants select on
    ''' dxstats_&lt;PlanID&gt;. The grant only succeeds if that DDL created a view with exactly this
    ''' name.
    ''' </summary>
    Private Function CreateDxStatsView() As Boolean
        Dim retval As Boolean = False
        Dim DDL As String
        Dim GrantDDL As String
        Dim StatsView As String

        StatsView = "dxstats_" & pObj.PlanID
        GrantDDL = "grant select on " & StatsView & " to dx_user_role"


        DDL = InitMain.g_DxSql.GetStatsViewDDL

        '   create stats view dxstats_<planid>
        conRPMS.Execute(DDL)
        conRPMS.Execute(GrantDDL)
        retval = True
        Return retval

    End Function
    ''' <summary>
    ''' The rownum &lt; 1 select returns no rows but yields a DataTable with the plan_data columns.
    ''' One filled row is added, and UpdateDatabase receives the table, that select and a text
    ''' INSERT built alongside it. An empty returned string counts as success.
    ''' </summary>
    Private Function InsertPlanRecord() As Boolean
        Dim retval As Boolean = False
        Dim flds As String = Nothing
        Dim vals As String = Nothing
        ' This local sql shadows the module field, so the schema select handed to UpdateDatabase
        ' stays separate from the shared query text.
        Dim sql As String
        Dim s As String

        flds &= "plan_id,"
        flds &= "plan_name,"
        flds &= "plan_group_name,"
        flds &= "sg_name_id,"
        flds &= "sa_name_id,"
        flds &= "state_code,"
        flds &= "plan_type,"
        flds &= "plan_series,"
        flds &= "plan_version,"
        flds &= "plan_status,"
        flds &= "username"
        sql = "select " & flds & " from plan_data where rownum < 1"
        dt = conRPMS.ClientCursor(sql)

        Dim dr As DataRow = dt.NewRow
        With dr
            .BeginEdit()
            .Item("plan_id") = pObj.PlanID
            vals &= pObj.PlanID & ","
            .Item("plan_name") = pObj.PlanName
            vals &= pObj.PlanName & ","
            .Item("plan_group_name") = pObj.PlanGroupName
            vals &= pObj.PlanGroupName & ","
            .Item("sg_name_id") = pObj.CensusGeogID
            vals &= pObj.CensusGeogID & ","
            .Item("sa_name_id") = pObj.CensusAttrID
            vals &= pObj.CensusAttrID & ","
            .Item("state_code") = pObj.State
            vals &= pObj.State & ","
            .Item("plan_type") = pObj.PlanType
            vals &= pObj.PlanType & ","
            .Item("plan_series") = pObj.PlanSeries
            vals &= pObj.PlanSeries & ","
            .Item("plan_version") = pObj.PlanVersion
            vals &= pObj.PlanVersion & ","
            ' New plans are stored with plan_status "X".
            .Item("plan_status") = "X"
            vals &= "X,"
            .Item("UserName") = InitMain.g_UserName
            vals &= InitMain.g_UserName & ","
            .EndEdit()
        End With
        dt.Rows.Add(dr)

        s = "INSERT INTO plan_data (" & flds & ") VALUES (" & vals & ")"
        If conRPMS.UpdateDatabase(dt, sql, s, "Insert") = "" Then
            retval = True
        Else
            retval = False
        End If
        dt = Nothing

        Return retval

    End Function
    ''' <summary>
    ''' Seeds dxplan_&lt;PlanID&gt; with one row per sg_id listed in the state's dx_sg_xref for the
    ''' plan's geography, with dist_id 0, prop_id 0 and lock_status 'N'. Because sg_id is the
    ''' primary key, the insert fails if the geography lists the same sg_id twice.
    ''' </summary>
    Private Function InitPlanTable() As Boolean
        Dim retval As Boolean = False
        Dim DxPlan As String
        Dim SgXref As String

        DxPlan = "dxplan_" & pObj.PlanID
        SgXref = pObj.State & ".dx_sg_xref"

        '   create initial plan records from sg_xref records for the selected sg_name_id
        sql = "insert into " & DxPlan & _
            " (sg_id, dist_id, prop_id, lock_status) " & _
            "select sg_id, 0, 0, 'N' from " & _
            SgXref & " where sg_name_id = " & pObj.CensusGeogID
        conRPMS.Execute(sql)
        retval = True
        Return retval

    End Function


End Module
