Imports esriDistGenPlan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports System.Data

''' <summary>
''' The table names and levels are read from g_ActivePlan when the object is constructed. A plan
''' activated later is not seen by an existing instance.
''' </summary>
<System.Runtime.InteropServices.ProgId("PlanGeography_NET.PlanGeography")> _
Public Class PlanGeography

    Private m_pProgfact As IProgressDialogFactory
    Private m_pProgDialog As IProgressDialog2
    Private m_pStepProg As IStepProgressor
    Private m_pTrackCancel As ITrackCancel

    Private m_PlanObj As IPlanProperties
    Private m_DxSgXrefTable As String
    Private m_DxSgPcXrefTable As String
    Private m_PlanTable As String
    Private m_TopLevel As Short
    Private m_BottomLevel As Short

    Private dt As DataTable

    ''' <summary>
    ''' Returns True only when at least one plan row was updated. sgid is written into the SQL as a
    ''' quoted string.
    ''' </summary>
    Public Function SetFeatureLock(ByRef sgid As Integer, ByRef LockFeature As Boolean) As Boolean
        Dim sql As String

        Dim sgKeyFld As String = g_ActivePlan.SGKeyFld

        If LockFeature Then
            ' Lock the feature
            sql = "update " & m_PlanTable & " set lock_status = 'LOCKED' where " & sgKeyFld & " = '" & sgid & "'"
        Else
            ' Unlock the feature
            sql = "update " & m_PlanTable & " set lock_status = 'UNLOCKED' where " & sgKeyFld & " = '" & sgid & "'"
        End If

        WriteLog.Write2Log(sql)
        If g_conDxUser.Execute(sql) > 0 Then
            SetFeatureLock = True
        Else
            SetFeatureLock = False
        End If

    End Function
    ''' <summary>
    ''' The SQL in this class uses MINUS and aliased UPDATE statements, so the user connection must
    ''' accept that dialect.
    ''' </summary>
    Public Function SetPlanSumLevel(ByRef target_level As Short) As Boolean

        ' This function allows a plan developer to set the geographic entity
        ' that they select in their map. It does not require that the highlighted
        ' features are contiguous. Here is what it does:

        ' Action:   Perform analysis on the highlighted plan features. Analysis
        '           consists of two questions:
        '           1) Does the sg (block/block group/trct/county) have the same plan association
        '              as the pc where the sg lies?
        '              -- Delete ALL sg records from the plan table that have a different
        '                 plan association
        '           2) Do ALL sgs within the larger entity (PC) have the same plan association?
        '              -- If YES, insert plan assignments for the PC level
        '           3) Does ALL PCs within the county the same plan association?
        '              -- If YES, insert plan assignments for the County level

        ' Returns:  True if successful. False if unsuccessful.

        ' Notes:    IN ACTUALITY, the user selects the larger enitity (PC) from the map.
        '           It items conform to the process above -- all that is necessary is to
        '           identify this entity. However, some filtering is done by the selection
        '           on the map. Say the user selects a County
        '           1) Remove all select sg feature that do not have the same plan
        '              association at the PC level. This filtering is done by selecting the
        '              correct plans in the selection of the sg features.
        '           2) Delete all sg rows that have another plan association. (This is done automatically)
        '           3) if the SAME plan association applies then there is no work.
        '           4) If some DIFFERENT assocation occurs then DELETE ALL sgs that not part of a complete county

        Dim sql As String
        Dim ret As Boolean = False

        ' Validate target_level
        If target_level < m_TopLevel Or target_level > m_BottomLevel Then
            ' A level outside m_TopLevel..m_BottomLevel returns False before any dialog is shown.
            Exit Function ' returning false
        End If

        ' Get Target Level name, used for status bar processing
        Dim sTLevelName As String = Nothing
        Select Case target_level
            Case 1
                sTLevelName = "County"
            Case 2
                sTLevelName = "Tract"
            Case 3
                sTLevelName = "Block Group"
            Case 4
                sTLevelName = "Block"
        End Select

        ' 0) Initialize the Status Bar
        InitStatusBar()
        Try
        m_pProgDialog.ShowDialog()
        m_pStepProg.MaxRange = 4
        m_pStepProg.StepValue = 1
        m_pStepProg.Message = "Setting Maximum Census Geography to " & sTLevelName
        m_pStepProg.Step()

        ' 1) Check to see if all sgs associated with the selection ARE part of the proper PC
        Dim SL_sum_level, LT_sum_level As Short
        ' The bottom level has nothing below it to push rows into, so in that case the loop stops
        ' one level above it.
        If target_level = m_BottomLevel Then
            LT_sum_level = m_BottomLevel - 1
        Else
            LT_sum_level = target_level
        End If

        For SL_sum_level = m_TopLevel To LT_sum_level

            ' 8) Set up a progress dialog and insert into or delete rows from the plan table
            m_pStepProg.Step()
            Debug.Print(m_pStepProg.Position)
            ' Each pass copies every plan row at level SL down to target_level. If anything was
            ' inserted, all rows at level SL are then removed.
            InsertSumLevel(SL_sum_level, target_level)
        Next
        m_pStepProg.Step()
        Debug.Print(m_pStepProg.Position)

        Finally
        ' Close the progress Bar
        CloseStatusBar()
        End Try

        ' Returns True whenever the level was valid. The row counts from InsertSumLevel are not
        ' checked.
        Return True

    End Function

    Public Function InsertMaxPlanLevel() As Integer
        ' This function inserts features such if two pcs (in different
        ' counties) have the same plan, then the LCL level for the county, state
        ' and zip level are inserted. Consider the following:
        ' PC1 assigned Plan 502 and belongs to Cnty 1
        ' PC2 assigned Plan 502 and belongs to Cnty 2
        ' Cnty1 and Cnty2 are both part of ZIP Z1 (this implies that PC1 and
        ' PC2 are also part of ZIP Z1)
        ' Then plan 502 is assigned to Cnty1, Cnty2 and Zip Z1;

        ' There are cases where all children must be part of the parent -- the following
        ' is an example:
        'Consider three tracts (Block, TRact, Block Groups)
        'B, BG, T all belong to the same plan
        'After processing we determine that BG, T, Z belong to the same plan
        'and that B does as well (this only means that we deleted and BLock records
        'from a plan that shouldn't own it at one time. Now block does belong and so
        'does "b group", so "tr" and "zip" also get added by default.
        'If a record is added to the PLAN table ALL PARENTS get added also in the new plan.

        Dim sql As String
        Dim ret As Integer
        Dim SL_sum_level As Short

        Dim sum_inserts As Integer = 0
        Dim sum_deletes As Integer = 0

        Dim PC_sum_rows, CL_sum_level As Short

        ' 0) Initialize the Status Bar
        InitStatusBar()
        Try
        m_pProgDialog.ShowDialog()
        m_pStepProg.MaxRange = 5
        m_pStepProg.StepValue = 1
        m_pStepProg.Message = "Analyzing Census Geography and Plan Assignments"
        m_pStepProg.Step()
        Debug.Print(m_pStepProg.Position)

        ' 1) Plan records should NEVER cross sg entities. There should be a separate
        ' PC feature for every sg boundary crossed. This is done during the
        ' delete sg phase of this analysis. Ability to delete sg features make the
        ' is assumption valid.

        ' 4) Insert LCL_ID at all levels above LCL level but below Max level IF
        ' an LCL has ONLY non-zero values
        ' Consider the Example where LCL = 1 and Max = 4
        ' for SL_sum_level = 1 to 3 ' over all levels above LCL level
        ' If SL = 1 THEN (LCL level)
        '   If all SG have Plan Assocation = LCL ID
        ' IF SL = 2 (one level above LCL)
        '   If all SG.PA have same
        'Delete rows WHERE previous count(lcl_id) - previous count (distinct lcll_id) = 1
        '   this allows us to insert insert rows and delete redundant and also insert different

        ' 5) Find all rows that have the ppcenatomic_level one level above the LCL_LEVEL (counties)
        ' that DO NOT have any nonzero sgs (tract, bg, block rows) as children.
        ' Delete these rows. (PA can never = zero)

        ' Further explanation needed here -- Step 5 does the work needed when
        ' a feature is unselected and now does not possess a NonZero plan assignment
        ' Suppose BLOCKA1 and BLOCKA2 are assigned plan 101 in Contra Costa County
        ' BLOCKA1 and BLOCKA2 combine to form Contra Costa County
        ' BLOCKA2 is unselected and plan = 0; BLOCKB2
        ' Insertion Logic will insert PC feature, SL 1 features and LCL features but no SL2 features
        ' Need code to "delete" these lower level parents

        ' 7) Return the records (rows) that were inserted into the plan table as a result
        ' of this routine

        ' Process the plan analysis according to algorithm described above

        ' Purpose is to set the LCL origin levels for all new plan assignments

        For SL_sum_level = m_TopLevel To m_BottomLevel - 1

            ' 8) Set up a progress dialog and insert into or delete rows from the plan table
            m_pStepProg.Step()
            Debug.Print(m_pStepProg.Position)
            ' First every assignment is pushed down to the bottom level, so that parents can be
            ' rebuilt from block rows alone.
            InsertSumLevel(SL_sum_level, m_BottomLevel)
        Next

        If m_TopLevel < m_BottomLevel Then
            ' Process for every level that is above the bottom level
            ' Things will work out differently for plans with the same max and base level
            For SL_sum_level = m_TopLevel To m_BottomLevel - 1 Step 1

                ' 4) Insert the LCL_ID for this SL_sum_level if NO ZEROS are present
                m_pStepProg.Message = "Inserting Parent Features for Level " & SL_sum_level
                m_pStepProg.Step()
                Debug.Print(m_pStepProg.Position)
                ' The join level is fixed at 4, so parents are built only from block rows. A
                ' parent is inserted only when all of its plan-assigned blocks share one dist_id.
                sum_inserts = sum_inserts + InsertParentLevel(SL_sum_level, CShort(4))
            Next

            ' 5) Delete odd ball parents
            For SL_sum_level = m_BottomLevel To m_TopLevel + 1 Step -1
                m_pStepProg.Message = "Processing Level " & SL_sum_level & " to " & SL_sum_level - 1
                m_pStepProg.Step()
                Debug.Print(m_pStepProg.Position)

                ' 6) Delete the Parent information
                sum_deletes = sum_deletes + DeleteChildLevel(SL_sum_level, CShort(SL_sum_level - 1))
            Next
        End If

        ' Tabulate property data in the pc table
        m_pStepProg.Message = "Updating plan attributes"
        m_pStepProg.Step()
        'this is done twice (here and in PlanGen) to allow for plan type projects

        sql = "update " & m_PlanTable & " p set prop_id = dist_id, prop_name = dist_name "
        g_conDxUser.Execute(sql)
        sql = "update " & m_PlanTable & " p set lock_status = 'UNLOCKED' where lock_status is null "
        g_conDxUser.Execute(sql)

        Finally
        ' Close the progress Bar
        CloseStatusBar()
        End Try

        ' The ending and starting counts do not tell the whole story.
        Return sum_inserts - sum_deletes

    End Function
    Public Function InsertParentFeature(ByRef v_sg_id As Integer) As Integer
        ' Needs to be called when a new shape is added to the layer
        ' You need the parent geography in addition to the sg_id
        ' since it can act as a bounding box for this analysis.

        Dim sg_p_id_par As Integer
        Dim sum_level_par As Short
        Dim candidate_id As Integer

        Dim sql As String
        Dim p_max_level As Short

        Dim v_rows, v_lvl, i As Integer
        Dim col_arr(,) As Object

        Dim sum_inserts As Integer = 0
        Dim sum_deletes As Integer = 0

        ' Determine if the new feature has a parent
        ' Find the parent geography
        sql = "select sg_p_id, sum_level from "
        ' sum_level is the level of the feature itself, and sg_p_id is its parent one level up. A
        ' feature with no xref row returns 0.
        sql = sql & m_DxSgPcXrefTable & " where sg_id = " & v_sg_id
        dt = g_conDxUser.ExecuteSql(sql)
        ' Only the first xref row is used if several match.
        If dt.Rows.Count Then
            sg_p_id_par = CInt(dt.Rows(0).Item(0))
            sum_level_par = CShort(dt.Rows(0).Item(1))
            dt = Nothing
        Else
            ' This feature has no parent
            dt = Nothing
            GoTo EndProcessing
        End If

        ' Handle the scenario if the current feature is a PC
        p_max_level = sum_level_par - 1
        ' Example: with a top level of 2, a feature at level 2 has p_max_level 1, so its parent
        ' lies above the plan and nothing is done.
        If p_max_level < m_TopLevel Then
            ' Since this geography has no children
            ' Do not process
            GoTo EndProcessing
        End If

        'The current process: we look for a new feature (block? polygon) in a pc
        'then we easier in any block to the parent (PC) pc to the difference will be
        'considerable but the same pc the most likely
        'solution may be to loop through each child until we find that the pc has 1 && only 1
        'candidate, which we will add to the sg table
        '16) Determine if all remaining children of the parent have the same
        ' candidate_id; this will be the new parent association

        sql = "select Distinct(p.dist_id) "
        sql = sql & " From "
        sql = sql & m_DxSgPcXrefTable & " l1, "
        sql = sql & m_DxSgPcXrefTable & " l2, "
        sql = sql & m_DxSgPcXrefTable & " l3, "
        sql = sql & m_DxSgPcXrefTable & " l4, "
        sql = sql & m_PlanTable & " p "
        sql = sql & " Where "
        sql = sql & "   l4.sg_p_id = l3.sg_id and "
        sql = sql & "   l3.sg_p_id = l2.sg_id and "
        sql = sql & "   l2.sg_p_id = l1.sg_id and "
        sql = sql & "   l1.sum_level = 1 and "
        sql = sql & "   l2.sum_level = 2 and "
        sql = sql & "   l3.sum_level = 3 and "
        sql = sql & "   l4.sum_level = 4 and "
        ' The four-way join requires a full chain down to level 4. Siblings without a plan row add
        ' no dist_id, so a single distinct value means the assigned siblings agree, not that every
        ' sibling is assigned.
        sql = sql & "   l" & sum_level_par & ".sg_id = p.sg_id and "
        sql = sql & "   l" & sum_level_par - 1 & ".sg_id = " & sg_p_id_par

        dt = g_conDxUser.ExecuteSql(sql)
        If dt.Rows.Count Then
            col_arr = g_conDxUser.GetRows(dt, -1, -1)
            dt = Nothing
        Else
            ' This parent has no children
            dt = Nothing
            GoTo EndProcessing
        End If

        ' If there are other children in other plans then 
        ' append to the plan starting with the highest level and
        ' delete all lower level features from the current level to the bottom level
        ' delete children id ONLY if a parent id
        v_lvl = UBound(col_arr, 2) + 1
        ' A parent row is written only when exactly one dist_id is found.
        If v_lvl <> 1 Then
            ' There are more than one kid here
            ' Do not proceed
        Else
            ' Since there is ONLY one kid then
            ' ALL blocks in the same PC are in the same PC
            ' if the current_id is the same as the candidate_id then
            ' there is nothing more to do here since is no mapping
            ' change (i.e. the association is the same)
            ' No more to do here.
            candidate_id = col_arr(0, 0)

            ' insert all parents of the top level of the new assignment
            ' Put these in the appropriate level based on the current coverage being processed
            sql = "insert into " & m_PlanTable & " ( sg_id, dist_id, prop_id, lock_status, dist_name, prop_name ) select "
            sql = sql & sg_p_id_par & ", " & candidate_id & ", " & candidate_id & ", 'UNLOCKED', max(dist_name), max(dist_name) from " & m_PlanTable & " where dist_id = " & candidate_id
            sum_inserts = g_conDxUser.Execute(sql)

            ' delete all children of the current insertion
            ' This is so we don't violate the uniqueness index
            If sum_inserts > 0 Then
                ' Removes the plan rows under the new parent, from the feature's level down to the
                ' bottom. The first child level is always below p_max_level, so the new parent row
                ' itself is kept.
                For i = sum_level_par To m_BottomLevel
                    sum_deletes = sum_deletes + DeleteChildrenById(p_max_level, sg_p_id_par, CShort(i))
                Next
            End If
        End If

        ' The ending and starting counts do not tell the whole story.
        InsertParentFeature = sum_inserts - sum_deletes
EndProcessing:
    End Function
    Public Function InsertChildFeatures(ByRef sum_level As Short, ByRef sg_p_id As Integer) As Integer
        ' Needs to be called when a PA is changed for a feature on a layer.
        ' You need the sum_level in addition to the sg_id since we don't know
        ' which SUM_level widget changed
        Dim sql As String
        Dim ins As Integer
        Dim del As Integer

        Call Write2Log("Inserting child features for level=" & sum_level & " and plan_group_id=" & sg_p_id)

        ' If calling the insert procedure then kids
        ' must be part of a larger feature so there
        ' is no need to look at a smaller SL
        If sum_level < m_BottomLevel Then

            ' Insert all children of this parent
            sql = "insert into " & m_PlanTable & _
            " ( sg_id, dist_id, prop_id, lock_status, dist_name, prop_name )" & _
            " select x.sg_id, p.dist_id, p.dist_id, 'UNLOCKED', p.dist_name, p.dist_name" & _
            " from " & m_DxSgPcXrefTable & " x, " & m_PlanTable & " p" & _
            " where p.sg_id = x.sg_p_id and p.sg_id = " & sg_p_id
            Call Write2Log(sql)
            ins = g_conDxUser.Execute(sql)

            ' 3) Delete the parent level since structure changed
            ' Needs to be done immediately as it to avoid
            ' A constraint violation (Tract inserted at block level) (when deleted sg id in plan table)
            sql = "delete from " & m_PlanTable & _
                  " where (SG_ID = " & sg_p_id & ")"
            Call Write2Log(sql)
            del = g_conDxUser.Execute(sql)
        End If
        ' Example: a tract split into 12 block groups returns 12 - 1 = 11.
        InsertChildFeatures = ins - del
    End Function

    ''' <summary>
    ''' The levels index the aliases l1..l4, so both arguments must lie between 1 and 4.
    ''' </summary>
    Private Function InsertParentLevel(ByRef v_sum_level As Short, _
                                        ByRef v_join_level As Short) As Integer

        ' This function inserts features when parents appear in the plan table
        ' solely based on the childrens associated parent
        ' Consider state level
        ' Get all zip features featured in the sg/pc table (as children of the state)
        ' Check to see if the children of these zips are associated with from the same state feature via the from table
        ' if so add the state feature to the plan table
        ' Opposite of DeleteChildLevel(sum_level, insert_level)
        ' insert_level is the level to USE in joining in the child training
        ' sum_level is the SL of the FEATURE being inserted
        Dim sql As String

        Call Write2Log("InsertParentLevel features for level=" & v_sum_level)

        ' The inner Group By makes each (sg_id, dist_id) pair distinct, so Count is the number of
        ' different plans below each parent. Only parents with exactly one plan are inserted, and
        ' min(dist_id) is then that plan. Example: a county whose blocks are all in 101 gets 101;
        ' one with blocks in 101 and 102 is skipped.
        sql = "insert into " & m_PlanTable & " ( sg_id, dist_id, dist_name ) "
        sql = sql & "select "
        sql = sql & "  sg_id, min(dist_id) as dist_id, min(dist_name) "
        sql = sql & "from ( "
        sql = sql & "   select "
        sql = sql & "     l" & v_sum_level & ".sg_id , p.dist_id, p.dist_name "
        sql = sql & "   From "
        sql = sql & m_DxSgPcXrefTable & " l1, "
        sql = sql & m_DxSgPcXrefTable & " l2, "
        sql = sql & m_DxSgPcXrefTable & " l3, "
        sql = sql & m_DxSgPcXrefTable & " l4, "
        sql = sql & m_PlanTable & " p "
        sql = sql & "   Where "
        sql = sql & "     l4.sg_p_id = l3.sg_id and "
        sql = sql & "     l3.sg_p_id = l2.sg_id and "
        sql = sql & "     l2.sg_p_id = l1.sg_id and "
        sql = sql & "     l1.sum_level = 1 and "
        sql = sql & "     l2.sum_level = 2 and "
        sql = sql & "     l3.sum_level = 3 and "
        sql = sql & "     l4.sum_level = 4 and "
        sql = sql & "     l" & v_join_level & ".sg_id = p.sg_id "
        sql = sql & "  Group By "
        sql = sql & "     l" & v_sum_level & ".sg_id , p.dist_id, p.dist_name "
        sql = sql & "  ) "
        sql = sql & "group By "
        sql = sql & "  sg_id "
        sql = sql & "having Count(sg_id) = 1 "

        InsertParentLevel = g_conDxUser.Execute(sql)
    End Function
    ''' <summary>
    ''' Deletes plan rows at child_level whose chain passes through parent_id at parent_level. If
    ''' child_level equals parent_level, the parent row itself is deleted.
    ''' </summary>
    Private Function DeleteChildrenById(ByRef parent_level As Short, _
                                        ByRef parent_id As Integer, _
                                        ByRef child_level As Short) As Integer

        ' This function deletes children of a given parent. This insures
        ' No overlapping records result for unique index requirements
        Dim sql As String
        Call Write2Log("DeleteChildrenById features for level=" & parent_level)

        sql = "delete from " & m_PlanTable
        sql = sql & " where sg_id in ("
        sql = sql & "   select "
        sql = sql & "     l" & child_level & ".sg_id "
        sql = sql & "   from "
        sql = sql & m_DxSgPcXrefTable & " l1, "
        sql = sql & m_DxSgPcXrefTable & " l2, "
        sql = sql & m_DxSgPcXrefTable & " l3, "
        sql = sql & m_DxSgPcXrefTable & " l4, "
        sql = sql & m_PlanTable & " p "
        sql = sql & "   Where "
        sql = sql & "     l4.sg_p_id = l3.sg_id and "
        sql = sql & "     l3.sg_p_id = l2.sg_id and "
        sql = sql & "     l2.sg_p_id = l1.sg_id and "
        sql = sql & "     l1.sum_level = 1 and "
        sql = sql & "     l2.sum_level = 2 and "
        sql = sql & "     l3.sum_level = 3 and "
        sql = sql & "     l4.sum_level = 4 and "
        sql = sql & "     l" & parent_level & ".sg_id = " & parent_id
        sql = sql & ")"

        DeleteChildrenById = g_conDxUser.Execute(sql)

    End Function

    ''' <summary>
    ''' Follows the direct sg_p_id link rather than the four-level chain. It deletes rows at
    ''' in_level whose parent at out_level has a plan row, in any plan.
    ''' </summary>
    Private Function DeleteChildLevel(ByRef in_level As Short, _
                                        ByRef out_level As Short) As Integer

        ' This function deletes children of a given parent. This insures
        ' No overlapping records result for unique index requirements
        Dim sql As String

        Call Write2Log("DeleteChildLevel features for level=" & in_level)

        sql = "delete from " & m_PlanTable
        sql = sql & " where sg_id in ("
        sql = sql & "select "
        sql = sql & "  xc.sg_id"
        sql = sql & " from "
        sql = sql & m_DxSgPcXrefTable & " xp, "
        sql = sql & m_DxSgPcXrefTable & " xc, "
        sql = sql & m_PlanTable & " p"
        sql = sql & " where "
        sql = sql & "  p.sg_id = xp.sg_id and"
        sql = sql & "  xp.sum_level = " & out_level & " and"
        sql = sql & "  xc.sum_level = " & in_level & " and"
        sql = sql & "  xp.sg_id = xc.sg_p_id"
        sql = sql & ")"

        DeleteChildLevel = g_conDxUser.Execute(sql)

    End Function

    ''' <summary>
    ''' Copies each plan row at from_level onto all of its to_level descendants, with dist_id used
    ''' for both dist_id and prop_id. Example: from 2 to 4, a tract in plan 101 with 30 blocks gives
    ''' 30 block rows in 101.
    ''' </summary>
    Private Function InsertSumLevel(ByRef from_level As Short, _
                                        ByRef to_level As Short) As Integer

        ' This function merely takes the children of a SINGLY assigned parent
        ' and inserts them in the lower level (recall that children are entirely present
        ' in the parent structure (sometimes!!! consider track?)

        Dim sql, sql_ins, sql_insf, sql_minus As String

        Call Write2Log("InsertSumLevel features for level=" & from_level)

        sql_insf = "l" & to_level & ".sg_id, p.dist_id, p.dist_id, 'UNLOCKED', p.dist_name, p.dist_name "

        ' sql_minus starts with the last condition of the insert's WHERE clause, so it must be
        ' appended after the chain joins. MINUS drops descendants already present with identical
        ' values at to_level.
        sql_minus = "l" & from_level & ".sg_id = p.sg_id"
        sql_minus = sql_minus & " minus select "
        sql_minus = sql_minus & " p.sg_id, p.dist_id, p.dist_id, 'UNLOCKED', p.dist_name, p.dist_name "
        sql_minus = sql_minus & " from "
        sql_minus = sql_minus & m_DxSgPcXrefTable & " x, "
        sql_minus = sql_minus & m_PlanTable & " p"
        sql_minus = sql_minus & " where "
        sql_minus = sql_minus & " p.sg_id = x.sg_id and"
        sql_minus = sql_minus & " x.sum_level = " & to_level


        sql_ins = "insert into " & m_PlanTable & " ( sg_id, dist_id, prop_id, lock_status, dist_name, prop_name )"
        sql_ins = sql_ins & " select "
        sql_ins = sql_ins & sql_insf
        sql_ins = sql_ins & " from "
        sql_ins = sql_ins & m_DxSgPcXrefTable & " l1, "
        sql_ins = sql_ins & m_DxSgPcXrefTable & " l2, "
        sql_ins = sql_ins & m_DxSgPcXrefTable & " l3, "
        sql_ins = sql_ins & m_DxSgPcXrefTable & " l4, "
        sql_ins = sql_ins & m_PlanTable & " p "
        sql_ins = sql_ins & " where "
        sql_ins = sql_ins & "  l4.sg_p_id = l3.sg_id and "
        sql_ins = sql_ins & "  l3.sg_p_id = l2.sg_id and "
        sql_ins = sql_ins & "  l2.sg_p_id = l1.sg_id and "
        sql_ins = sql_ins & "  l1.sum_level = 1 and "
        sql_ins = sql_ins & "  l2.sum_level = 2 and "
        sql_ins = sql_ins & "  l3.sum_level = 3 and "
        sql_ins = sql_ins & "  l4.sum_level = 4 and "
        sql_ins = sql_ins & sql_minus

        ' Insert the child values of a parent plan assignment
        If g_conDxUser.Execute(sql_ins) > 0 Then
            ' This runs only when rows were inserted. It then removes every row at from_level, not
            ' only the ones just copied.
            Call DeleteSumLevel(from_level)
        End If

    End Function

    ''' <summary>
    ''' Deletes every plan row at delete_level, whatever plan it belongs to.
    ''' </summary>
    Private Function DeleteSumLevel(ByRef delete_level As Short) As Integer

        ' This function deletes children of a given parent. This insures
        ' No overlapping records result for unique index requirements
        ' The query is: delete all rows in TRACT_ID's that are IN a geoZIP_ID that is valid
        ' Where state_id = outside (image max(state)) and Inside is Zip   (child icon state parent icon ZIP)
        ' The ZIP_IDs that we want are the ZIPS where there is not a STATE association
        Dim sql As String

        Call Write2Log("DeleteSumLevel features for level=" & delete_level)

        sql = "delete from " & m_PlanTable
        sql = sql & " where sg_id in ("
        sql = sql & "select "
        sql = sql & "  x.sg_id"
        sql = sql & " from "
        sql = sql & m_DxSgPcXrefTable & " x, "
        sql = sql & m_PlanTable & " p"
        sql = sql & " where "
        sql = sql & "  p.sg_id = x.sg_id and"
        sql = sql & "  x.sum_level = " & delete_level
        sql = sql & ")"

        DeleteSumLevel = g_conDxUser.Execute(sql)

    End Function

    ''' <summary>
    ''' A new factory and tracker are created on each call. The dialog fields are valid only between
    ''' InitStatusBar and CloseStatusBar.
    ''' </summary>
    Private Sub InitStatusBar()
        ' Set up a progress dialog and set the min and max range values
        m_pProgfact = New ProgressDialogFactoryClass
        m_pTrackCancel = New CancelTrackerClass

        ' Window handle 0 creates the dialog without a parent window.
        m_pStepProg = m_pProgfact.Create(m_pTrackCancel, 0)
        m_pProgDialog = CType(m_pStepProg, IProgressDialog2)
        m_pProgDialog.Animation = ESRI.ArcGIS.Framework.esriProgressAnimationTypes.esriProgressSpiral
        m_pProgDialog.Title = "Plan Geography"
    End Sub

    Private Sub CloseStatusBar()
        '/**
        ' Screen update. May not be necessary on very fast machines
        ' Here we have at least 5 sub steps so we should update every
        ' 20% until completion
        ' */

        m_pProgDialog.HideDialog()
        m_pProgfact = Nothing
        m_pTrackCancel = Nothing
        m_pStepProg = Nothing
        m_pProgDialog = Nothing

    End Sub

    Private Sub Class_Initialize_Renamed()
        ' Block is the bottom level. m_TopLevel comes from the plan and is the highest level that
        ' assignments reach.
        m_BottomLevel = 4

        ' Used for reading the data and configuration tables
        m_DxSgXrefTable = g_ActivePlan.State & ".DX_SG_XREF"

        ' The table names are qualified with the plan's State, so g_ActivePlan must be set before
        ' New is called.
        m_DxSgPcXrefTable = g_ActivePlan.State & ".DX_SGPC_XREF"
        m_PlanTable = g_ActivePlan.PlanTable

        m_TopLevel = CShort(g_ActivePlan.MaxLevel)

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
