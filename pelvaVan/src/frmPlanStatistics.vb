' Shows a districting plan's statistics in list views on a tabbed form. Callers get one shared
' form from GetInstance and give it the plan through PlanProperties. The form reloads each time it
' is activated. LoadStatistics passes the selected tab to LoadStatisticsForTabIndex. That method
' opens the plan workspace database, runs stored queries whose names end in the plan ID, and hands
' each recordset to PopulateListView. For the proposed statistics, GetSelectedDistIDs first reads
' the district IDs of the selected features from the plan table in the focus map, so those
' districts can be highlighted.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI

Public Class frmPlanStatistics

    Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DistrictingExtension\frmPlanStatistics.frm"

    Private m_pPlanProps As esriDistGenPlan.IPlanProperties

    ''' <summary>
    ''' Row styles chosen in PopulateListView: ADD is blue bold, REMOVE is red and DEFAULT is black,
    ''' all in 8pt Arial.
    ''' </summary>
    Private Const ADD_STYLE As Short = 1
    Private Const REMOVE_STYLE As Short = 2
    Private Const DEFAULT_STYLE As Short = 3

    ''' <summary>
    ''' Holds the single form handed out by GetInstance.
    ''' </summary>
    Private Shared m_instance As frmPlanStatistics

    ''' <summary>
    ''' Creates the form on the first call only; every later call returns that same object.
    ''' </summary>
    Public Shared Function GetInstance() As frmPlanStatistics
        If m_instance Is Nothing Then
            m_instance = New frmPlanStatistics
        End If
        GetInstance = m_instance
    End Function

    ''' <summary>
    ''' Plan whose statistics are shown; while it is unset, LoadStatisticsForTabIndex and
    ''' GetSelectedDistIDs load nothing.
    ''' </summary>
    Public WriteOnly Property PlanProperties() As esriDistGenPlan.IPlanProperties
        Set(ByVal value As esriDistGenPlan.IPlanProperties)
            m_pPlanProps = value
        End Set
    End Property

    Private Sub frmPlanStatistics_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Passes the selected tab index, so only the lists that tab needs are filled.
    ''' </summary>
    Public Sub LoadStatistics()
        Dim selTabIndex As Short = vsIndexTabPlanStats.SelectedIndex
        Call LoadStatisticsForTabIndex(selTabIndex)
    End Sub

    ''' <summary>
    ''' Returns True when the last query run gives a recordset. It returns False when no plan is set
    ''' or when an error occurs; the error is shown in a message box and is not passed on to the
    ''' caller.
    ''' </summary>
    Public Function LoadStatisticsForTabIndex(ByRef tab_id As Short) As Boolean

        Try
            Dim t0 As Integer = System.Environment.TickCount
            Dim t1 As Integer
            Dim bSuccess As Boolean = True

            ' Leaves the function without a result assigned, so the caller gets False.
            If m_pPlanProps Is Nothing Then GoTo CleanUp
            Dim colAssignIDs As ArrayList = New ArrayList()
            Dim cur_dist_id As Integer = m_pPlanProps.CurrentDistrictNumber
            Dim plan_id As Integer = m_pPlanProps.PlanID
            Dim dxadmin As New elneVo.DxAdmin_ado()
            dxadmin.DXWSPath = m_pPlanProps.PlanWorkspacePath

            Dim planWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = dxadmin.GetDxWorkspace(m_pPlanProps.PlanWorkspacePath)
            Dim t As ITable

            ' The ComReleaser releases daoMgr when the Using block ends, including when an
            ' exception leaves it.
            Using ComReleaser As ComReleaser = New ComReleaser
                Dim daoMgr As elneVo.DAOMgr = New elneVo.DAOMgr
                ComReleaser.ManageLifetime(daoMgr)
                daoMgr.FileName = dxadmin.DXWSPath
                daoMgr.OpenDB()

                Dim rs As DAO.Recordset
                Try
                ' Tab 0 fills only the current-statistics list. Any other tab fills all three
                ' lists, so the proposed and assignment lists are refreshed only from a tab other
                ' than the first.
                If tab_id = 0 Then
                    rs = daoMgr.GetRecordSetByQDef("DX_STATS_CURR_" & plan_id)
                    If Not rs Is Nothing Then Call PopulateListView(rs, Me.lvCurrentStat, cur_dist_id)
                Else
                    ' The selected IDs are read before the queries so the proposed list can mark
                    ' those districts. When nothing is selected this is Nothing, and proposed rows
                    ' get only the current-district or default style.
                    colAssignIDs = GetSelectedDistIDs()
                    rs = daoMgr.GetRecordSetByQDef("DX_STATS_CURR_" & plan_id)
                    If Not rs Is Nothing Then
                        Call PopulateListView(rs, Me.lvCurrentStat, cur_dist_id)
                        ' Each intermediate recordset is closed and released before rs is reused.
                        ' The last one is closed after the branch.
                        rs.Close()
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(rs)
                    End If

                    rs = daoMgr.GetRecordSetByQDef("DX_STATS_PROP_" & plan_id)
                    If Not rs Is Nothing Then
                        Call PopulateListView(rs, Me.lvProposedStat, cur_dist_id, colAssignIDs)
                        rs.Close()
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(rs)
                    End If

                    rs = daoMgr.GetRecordSetByQDef("DX_STATS_ASGN_" & plan_id)
                    If Not rs Is Nothing Then
                        Call PopulateListView(rs, Me.lvAssignmentStat, cur_dist_id)
                    End If

                    dxadmin = Nothing
                    planWS = Nothing
                    t = Nothing
                End If
                ' rs now holds the last query run: the current statistics on tab 0, the assignment
                ' statistics otherwise. Only its absence sets the result to False; a missing
                ' current or proposed query on other tabs does not.
                If Not rs Is Nothing Then
                    rs.Close()
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(rs)
                Else
                    bSuccess = False
                End If

                daoMgr.CloseDB()
                Catch
                    If Not rs Is Nothing Then rs.Close()
                    daoMgr.CloseDB()
                    Throw
                End Try

                t1 = System.Environment.TickCount
            End Using
            LoadStatisticsForTabIndex = bSuccess
        Catch ex As Exception
            MsgBox("Error in LoadStatisticsForTabIndex. Description: " & Err.Description, MsgBoxStyle.Information, "Load Statistics")
        End Try

CleanUp:

    End Function

    ''' <summary>
    ''' Returns the distinct DIST_ID values, as strings, of plan-table rows whose key appears in
    ''' this plan's selected-features table. It returns Nothing when no plan is set, no table
    ''' matches, no row has a DIST_ID, or an error occurs.
    ''' </summary>
    Private Function GetSelectedDistIDs() As System.Collections.ArrayList
        Dim t0 As Integer = System.Environment.TickCount
        On Error GoTo ErrorHandler

        Dim dictColAssignIDs As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim i As Integer

        Dim pITbl As IStandaloneTable
        Dim pITblColl As IStandaloneTableCollection
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim pTbl As ITable
        Dim pQF As IQueryFilter
        Dim pDataset As IDataset
        Dim pWs As IFeatureWorkspace
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pDisplayTbl As IDisplayTable
        Dim pOsgdbTbl As ITable
        Dim v As Object

        GetSelectedDistIDs = Nothing

        Dim SelectedIDs As ArrayList = New ArrayList
        If Not m_pPlanProps Is Nothing Then
            ' AppRef gives the running ArcMap application, whose document supplies the focus map.
            Dim pObj As Object = CreateObject("esriFramework.AppRef")
            pApp = pObj

            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap

            pITblColl = pMap
            ' Each non-matching table is cleared at the end of its iteration, so pITbl is Nothing
            ' when no name matches. Only the table name is upper-cased, so a match needs PlanTable
            ' to be stored in upper case.
            For i = 0 To pITblColl.StandaloneTableCount - 1
                pITbl = pITblColl.StandaloneTable(i)
                If UCase(pITbl.Name) = m_pPlanProps.PlanTable Then
                    Exit For
                End If
                pITbl = Nothing
            Next

            If Not pITbl Is Nothing Then
                pTbl = pITbl.Table
                pDataset = pTbl
                pWs = pDataset.Workspace
                Dim bUseWhereClause As Boolean = True

                pQF = New QueryFilter()
                ' For key field KEY and plan 12, the clause reads "KEY IN ( SELECT KEY FROM
                ' DX_SelectedFeatures_12)", so only rows whose keys appear in the
                ' selected-features table are returned.
                pQF.WhereClause = m_pPlanProps.SGKeyFld & " IN ( SELECT " & m_pPlanProps.SGKeyFld & " FROM DX_SelectedFeatures_" & m_pPlanProps.PlanID & ")"


                ' The cursor recycles its row object, so each value is read before NextRow is
                ' called.
                pCursor = pTbl.Search(pQF, True)
                pRow = pCursor.NextRow
                Dim idx As Integer = pTbl.FindField("DIST_ID")
                While Not pRow Is Nothing
                    v = pRow.Value(idx)
                    If IsDBNull(v) = False Then
                        ' The dictionary removes duplicates. Rows with DIST_ID 3, 3, 5 and a null
                        ' give "3" and "5".
                        If Not (dictColAssignIDs.ContainsKey(CStr(v))) Then
                            dictColAssignIDs.Add(CStr(v), CStr(v))
                        End If
                    End If

                    pRow = pCursor.NextRow
                End While
            End If


            If Not dictColAssignIDs Is Nothing Then
                If dictColAssignIDs.Count > 0 Then
                    Dim key As String

                    Dim enKey As Dictionary(Of String, String).KeyCollection.Enumerator = dictColAssignIDs.Keys.GetEnumerator()
                    While enKey.MoveNext
                        key = enKey.Current
                        SelectedIDs.Add(dictColAssignIDs(key))
                    End While
                    enKey.Dispose()

                    If SelectedIDs.Count > 0 Then GetSelectedDistIDs = SelectedIDs
                End If
            End If


        End If

        Dim t1 As Integer = System.Environment.TickCount
        GoTo CleanUp

ErrorHandler:
        ' Errors are reported here and the function then returns Nothing instead of raising them.
        MsgBox("Error in GetSelectedDistIDs. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Get Selected IDs")
        GetSelectedDistIDs = Nothing

CleanUp:

        pITblColl = Nothing
        pMap = Nothing
        pMxDoc = Nothing
        pITbl = Nothing
        pDataset = Nothing
        pTbl = Nothing
        pWs = Nothing
        pDisplayTbl = Nothing
        pOsgdbTbl = Nothing
        ' The cursor is released explicitly; the other references are only cleared.
        If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)

        pCursor = Nothing
        pRow = Nothing
        dictColAssignIDs = Nothing

    End Function

    Private Sub Form_Terminate_Renamed()
    End Sub

    Private Sub frmPlanStatistics_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    End Sub

    ''' <summary>
    ''' Sets the details view and clears the items. Columns are left in place, so PopulateListView
    ''' clears them itself after calling this.
    ''' </summary>
    Public Sub InitializeListView(ByRef lv As System.Windows.Forms.ListView)

        With lv
            .View = System.Windows.Forms.View.Details
            .LabelEdit = False
            .AllowColumnReorder = True
            .FullRowSelect = True
            .GridLines = True
            .Sorting = System.Windows.Forms.SortOrder.None
        End With

        If Not IsNothing(lv.Items) Then lv.Items.Clear()

    End Sub

    'Using the PlanStats recordset, populates the listview control
    Public Sub PopulateListView(ByRef PlanStats As DAO.Recordset, ByRef lv As System.Windows.Forms.ListView, Optional ByRef cur_dist As Integer = 0, Optional ByRef col_assigned As ArrayList = Nothing)
        ' The list is rebuilt from scratch: columns come from the recordset fields, one item per
        ' record. Field 0 is the district ID used to pick the row style.
        Dim i As Short
        Dim t0 As Integer = System.Environment.TickCount
        Dim t1 As Integer
        Dim fc As DAO.Field
        Dim rsTemp As DAO.Recordset

        If Not PlanStats Is Nothing And Not lv Is Nothing Then
            rsTemp = PlanStats
            InitializeListView(lv)
            lv.Columns.Clear()
            ' Field 0 goes into a zero-width column, so the ID drives highlighting without being
            ' seen.
            lv.Columns.Add("ID")
            lv.Columns(0).Width = 0
            For i = 1 To rsTemp.Fields.Count - 1        '0 is the id that should be checked for bgcolor
                fc = rsTemp.Fields(i)
                Dim field_name As String = fc.Name
                lv.Columns.Add(field_name)
                lv.Columns(i).Width = 80
            Next i
            lv.Refresh()

            Dim k As Integer = 1
            ' The loop runs RecordCount times from the first record. Item index rc matches the
            ' record position because the list was just cleared.
            If (rsTemp.RecordCount > 0) Then rsTemp.MoveFirst()
            For rc = 0 To rsTemp.RecordCount - 1
                lv.Items.Add(rsTemp.Fields(0).Value.ToString)
                fc = rsTemp.Fields(0)
                Dim item_id As Integer = CInt(rsTemp.Fields(fc.Name).Value)
                Dim color_style As Short = DEFAULT_STYLE

                'determine which style the id should be
                If Not col_assigned Is Nothing Then
                    Dim j As Integer
                    Dim tempId As Integer
                    For j = 0 To col_assigned.Count - 1
                        tempId = CInt(col_assigned(j))
                        If tempId = item_id Then color_style = REMOVE_STYLE
                    Next
                End If
                ' This check runs after the selected-ID check, so the current district wins.
                ' Example: cur_dist 4 and col_assigned "4","7" make row 7 red, row 4 blue bold
                ' even though it is selected, and every other row black.
                If item_id = cur_dist Then color_style = ADD_STYLE

                For i = 1 To rsTemp.Fields.Count - 1    'skip over id field; start at 1 instead of 0
                    fc = rsTemp.Fields(i)
                    ' Memo and binary fields show placeholder text. Text fields left-align their
                    ' column. Other types show their ToString value.
                    Select Case fc.Type
                        Case DAO.DataTypeEnum.dbLongBinary
                            lv.Items(rc).SubItems.Add("[LongBinary]")
                        Case DAO.DataTypeEnum.dbMemo
                            lv.Items(rc).SubItems.Add("[Memo]")
                        Case DAO.DataTypeEnum.dbText
                            lv.Columns(i).TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                            lv.Items(rc).SubItems.Add(rsTemp.Fields(i).Value.ToString)
                        Case Else
                            If i = 0 Then
                                lv.Columns(i).TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                                lv.Items(rc).SubItems.Add(GetDistName(CInt(rsTemp.Fields(i).Value.ToString)))
                            Else
                                lv.Items(rc).SubItems.Add(rsTemp.Fields(i).Value.ToString)
                            End If
                    End Select

                    ' The style applies to the whole item; it is set again for each field with the
                    ' same result.
                    Select Case color_style
                        Case ADD_STYLE
                            With lv.Items(rc)
                                .ForeColor = System.Drawing.Color.Blue
                                .Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
                            End With
                        Case REMOVE_STYLE
                            With lv.Items(rc)
                                .ForeColor = System.Drawing.Color.Red
                                .Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
                            End With
                        Case DEFAULT_STYLE
                            With lv.Items(rc)
                                .ForeColor = System.Drawing.Color.Black
                                .Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
                            End With
                    End Select
                Next i

                ' Redraws every 50 rows so a long list shows progress while it fills.
                If (k Mod 50) = 0 Then lv.Refresh()
                k = k + 1

                rsTemp.MoveNext()
            Next
        End If

        t1 = System.Environment.TickCount
        fc = Nothing
        rsTemp = Nothing
    End Sub

    ''' <summary>
    ''' Returns the name of the district with this number, or the number as text when no district in
    ''' the plan matches.
    ''' </summary>
    Private Function GetDistName(ByRef dist_id As Integer) As String
        Dim i As Integer
        Dim pDxDistrict As esriDistGenPlan.IDxDistrict
        GetDistName = dist_id

        Dim pDxDistricts As esriDistGenPlan.IDxDistricts = m_pPlanProps.Districts

        For i = 0 To pDxDistricts.DistrictCount - 1
            pDxDistrict = pDxDistricts.District(i)
            If pDxDistrict.DistrictNumber = dist_id Then
                GetDistName = pDxDistrict.Name
                Exit For
            End If
        Next

        pDxDistricts = Nothing
        pDxDistrict = Nothing
    End Function

    Private Sub frmPlanStatistics_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Reloads on every activation, so the lists reflect the plan's state when the form comes
        ' to the front.
        LoadStatistics()
    End Sub

End Class
