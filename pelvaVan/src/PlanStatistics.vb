' Drives the select, preview, commit and undo/redo cycle that assigns geographic units of a
' districting plan to the current district, and keeps a statistics form in step with each change.
' A caller sets CurrPlanProps to open the plan workspace and writes the chosen units into the
' plan's DX_SelectedFeatures table with WriteSelection. It then either previews them in
' PROP_ID/PROP_NAME or commits them to DIST_ID/DIST_NAME on the plan table. With transactions
' enabled, each commit also stores one history row per unit in DX_TRANSACTIONS, and
' UndoTransaction/RedoTransaction replay those rows by transaction number. Each edit runs in its
' own edit session on the shared workspace, and afterwards the form's tab control is reset so
' OnTabChange tells listeners which statistics tab is showing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports elneVo
Imports esriDistGenPlan

''' <summary>
''' Registers this ProgId for the class when it is exposed to COM; the public members below are what
''' such clients call.
''' </summary>
<ProgId("PlanStatistics_NET.PlanStatistics")>
Public Class PlanStatistics

    Private m_phWnd As Short

    ''' <summary>
    ''' Raised with the caption of the statistics tab now showing. m_oTab_SelectedIndexChanged,
    ''' Refresh and PopulateAllStatsForm raise it, so index changes this class makes itself also
    ''' reach listeners.
    ''' </summary>
    Public Event OnTabChange(ByRef TabName As String)
    Public Event OnContentChange()

    ''' <summary>
    ''' Tab control of the statistics form. WithEvents lets m_oTab_SelectedIndexChanged turn index
    ''' changes into OnTabChange; index 0 is current, 1 proposed and 2 assignment statistics.
    ''' </summary>
    Private WithEvents m_oTab As System.Windows.Forms.TabControl

    ''' <summary>
    ''' When False, commits change the plan table without writing history rows, and the transaction
    ''' table is dropped.
    ''' </summary>
    Private m_EnableTransactions As Boolean
    ''' <summary>
    ''' Starts True and is cleared after the first PreviewSelection copies PROP_ID into DIST_ID, so
    ''' that copy runs at most once per instance.
    ''' </summary>
    Private m_SyncPropId As Boolean
    ''' <summary>
    ''' Set True at construction and by WriteSelection, cleared by ClearSelection once it has reset
    ''' the preview; it decides whether ClearSelection copies DIST values back into the PROP fields.
    ''' </summary>
    Private m_SelectedFeatures As Boolean
    ''' <summary>
    ''' TRANS_ID of the last applied transaction, where 0 means nothing to undo. Undo applies this
    ''' id and then decrements; redo increments and then applies.
    ''' </summary>
    Private m_CurrentTransaction As Integer
    ''' <summary>
    ''' Highest TRANS_ID that redo may reach; redo is allowed only while m_CurrentTransaction is
    ''' below it.
    ''' </summary>
    Private m_NumberOfTransactions As Integer
    ''' <summary>
    ''' Name of the history table, set to DX_TRANSACTIONS at construction and used by create, drop,
    ''' commit and replay alike.
    ''' </summary>
    Private m_TransactionTable As String
    ''' <summary>
    ''' Active plan. It supplies table names, key field, plan id and current district to nearly
    ''' every method, so it has to be set before any of them run.
    ''' </summary>
    Private m_pActivePlan As IPlanProperties
    ''' <summary>
    ''' Workspace opened from the plan's path in CurrPlanProps. Every table operation here uses it
    ''' except WriteSelection, which opens its own through m_DxAdmin, and TabStatisticsAsTable,
    ''' which builds an in-memory one.
    ''' </summary>
    Private m_pFWS As IFeatureWorkspace
    Private m_pCnn As System.Data.OleDb.OleDbConnection
    Private m_DxAdmin As DxAdmin_ado

    Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DistrictingExtension\PlanStatistics.cls"

    ''' <summary>
    ''' Setting True recreates an empty transaction table and resets both counters, discarding all
    ''' history; setting False drops the table. Both paths use m_pFWS and the active plan's key
    ''' field, so CurrPlanProps has to be set first.
    ''' </summary>
    Public WriteOnly Property EnableTransactions() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo PROC_ERR

            m_EnableTransactions = Value

            If m_EnableTransactions Then
                DropTransactionTable()
                CreateTransactionTable()
                m_CurrentTransaction = 0
                m_NumberOfTransactions = 0
            Else
                DropTransactionTable()
            End If

            Exit Property
PROC_ERR:
            ' One specific error code is passed over: Resume Next continues with the statement
            ' after the one that failed, so a failed drop still lets the create and the counter
            ' resets run.
            If Err.Number = -2147217865 Then
                Resume Next
            End If
            MsgBox("Error in EnableTransactions. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Enable Transactions")
        End Set
    End Property

    ''' <summary>
    ''' Window handle of the statistics form instance, narrowed to a 32-bit integer.
    ''' </summary>
    Public ReadOnly Property hwnd() As Integer
        Get
            Return frmPlanStatistics.GetInstance.Handle.ToInt32()
        End Get
    End Property

    Public Property CurrPlanProps() As IPlanProperties
        Get
            Return m_pActivePlan
        End Get
        Set(ByVal Value As IPlanProperties)
            m_pActivePlan = Value

            If Not m_pActivePlan Is Nothing Then
                If Len(m_pActivePlan.PlanWorkspacePath) > 0 Then
                    Dim pDxAdmin As New DxAdmin_ado
                    pDxAdmin.DXWSPath = m_pActivePlan.PlanWorkspacePath
                    m_pFWS = pDxAdmin.GetDxWorkspace(m_pActivePlan.PlanWorkspacePath)
                    pDxAdmin = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Re-applies the next undone transaction with its TO_ID values and returns True; returns False
    ''' when nothing is left to redo. For example, with current 2 and count 3 it moves to 3 and
    ''' writes each unit's TO_ID district back.
    ''' </summary>
    Public Function RedoTransaction() As Boolean
        On Error GoTo PROC_ERR

        If m_CurrentTransaction < m_NumberOfTransactions Then
            m_CurrentTransaction = m_CurrentTransaction + 1
            ApplyTransaction(m_CurrentTransaction, False)
            RedoTransaction = True
            Exit Function
        End If

        RedoTransaction = False
        Exit Function
PROC_ERR:
        MsgBox("Error in RedoTransaction. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Redo Transaction")
    End Function

    ''' <summary>
    ''' Applies the current transaction with its FROM_ID values and only then steps back: current 3
    ''' undoes TRANS_ID 3 and leaves current at 2. At 0 it returns False and changes nothing.
    ''' </summary>
    Public Function UndoTransaction() As Boolean
        If m_CurrentTransaction > 0 Then
            ApplyTransaction(m_CurrentTransaction, True)
            m_CurrentTransaction = m_CurrentTransaction - 1
            UndoTransaction = True
        Else
            UndoTransaction = False
        End If
    End Function

    ''' <summary>
    ''' Empties the transaction table (a Nothing filter in DeleteRows removes every row), resets
    ''' both counters and reloads the statistics form; the plan table itself is left as it is.
    ''' </summary>
    Public Sub ClearTransactions()
        DeleteRows(m_pFWS, m_TransactionTable, Nothing)
        m_CurrentTransaction = 0
        m_NumberOfTransactions = 0
        PopulateAllStatsForm()
    End Sub

    ''' <summary>
    ''' Turns the current selection into committed assignments. Within one edit operation it writes
    ''' the current district into DIST_ID/DIST_NAME of every selected unit and, with transactions
    ''' on, records the change as a new transaction. On error the message is shown and False is
    ''' returned.
    ''' </summary>
    Public Function CommitSelection() As Boolean
        Dim nStartTime As Integer
        Dim nEndTime As Integer
        Dim nDistNum As Integer
        Dim sPlanTable As String
        Dim nPlanID As Integer
        Dim sKeyFld As String
        Dim sKeyValue As String
        Dim pQF As IQueryFilter
        Dim pCursor As ICursor
        Dim pPlanTable As ITable
        Dim pRow As IRow
        Dim pRowBuf As IRowBuffer
        Dim pTransTable As ITable
        Dim pInsCursor As ICursor
        Dim pTransQF As IQueryFilter
        Dim pWS As IWorkspace
        Dim pWSEdit As IWorkspaceEdit
        Dim sSelJoinSQL As String
        Dim nCounter As Integer
        Dim nCount As Integer

        Try
            nStartTime = Environment.TickCount
            CommitSelection = False

            sPlanTable = m_pActivePlan.PlanTable
            nPlanID = m_pActivePlan.PlanID
            nDistNum = m_pActivePlan.CurrentDistrictNumber
            sKeyFld = m_pActivePlan.SGKeyFld

            pWS = m_pFWS
            pWSEdit = pWS
            pQF = New QueryFilter

            ' StopEditing(True) below saves everything this edit operation changed together, plan
            ' rows and history rows alike.
            pWSEdit.StartEditing(False)
            pWSEdit.StartEditOperation()

            ' Subquery limiting updates to units whose key is in the plan's selection table; key
            ' GEOID and plan 7 give "GEOID IN ( SELECT GEOID FROM DX_SelectedFeatures_7)".
            sSelJoinSQL = m_pActivePlan.SGKeyFld & " IN ( SELECT " & m_pActivePlan.SGKeyFld & " FROM DX_SelectedFeatures_" & m_pActivePlan.PlanID & ")"

            ' SetTrans_PlanTables writes the DIST_ID and DIST_NAME of the plan rows, and the
            ' history rows when transactions are enabled.
            If m_EnableTransactions Then
                pTransTable = m_pFWS.OpenTable(m_TransactionTable)

                ' Drop the transactions that were undone before this commit
                If m_CurrentTransaction < m_NumberOfTransactions Then
                    pTransQF = New QueryFilter
                    ' Rows above the current id are the redo tail. With current 2 and count 4 this
                    ' removes TRANS_ID 3 and 4 before the new transaction is numbered 3, so redo
                    ' can no longer reach them.
                    pTransQF.WhereClause = "TRANS_ID > " & m_CurrentTransaction
                    pTransQF.SubFields = "*"
                    pTransTable.DeleteSearchedRows(pTransQF)
                    pInsCursor = Nothing
                    pTransQF = Nothing
                End If

                ' The new transaction's id is current + 1. SetTrans_PlanTables stamps every
                ' history row with m_CurrentTransaction, so this increment has to come before that
                ' call.
                m_CurrentTransaction = m_CurrentTransaction + 1
                m_NumberOfTransactions = m_NumberOfTransactions + 1

                pInsCursor = pTransTable.Insert(True)
                pQF = New QueryFilter
            End If
            ' pTransTable is Nothing when history is off; SetTrans_PlanTables only touches it when
            ' m_EnableTransactions is True.
            pPlanTable = m_pFWS.OpenTable(sPlanTable)
            SetTrans_PlanTables(sSelJoinSQL, pTransTable, pPlanTable)

            pWSEdit.StopEditOperation()
            pWSEdit.StopEditing(True)

            ' Points the form at the plan and reloads tab 0, so the current statistics reflect the
            ' districts just committed.
            frmPlanStatistics.GetInstance.PlanProperties = m_pActivePlan
            frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(0)
            m_oTab.SelectedIndex = 0

            CommitSelection = True

            pQF = Nothing
            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            pPlanTable = Nothing
            pRow = Nothing
            pRowBuf = Nothing
            pTransTable = Nothing
            If Not pInsCursor Is Nothing Then Marshal.FinalReleaseComObject(pInsCursor)
            pInsCursor = Nothing
            pTransQF = Nothing

            nEndTime = Environment.TickCount
        Catch ex As Exception
            MsgBox("Error in CommitSelection. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Commit Selection")
        End Try

        Return CommitSelection
    End Function

    ''' <summary>
    ''' For every selected plan row, this writes one history row when transactions are enabled
    ''' and then assigns the current district to DIST_ID and DIST_NAME. All history rows carry
    ''' m_CurrentTransaction and the same TO_ID.
    ''' </summary>
    Private Sub SetTrans_PlanTables(ByVal sSelJoinSQL As String, ByRef pTransTab As ITable, ByRef pTable As ITable)
        Try
            Dim nStartTime As Integer = Environment.TickCount
            Dim nEndTime As Integer
            Dim pInsCursor As ICursor
            Dim pQF As IQueryFilter
            Dim pUpdCursor As ICursor
            Dim pRow As IRow
            Dim pRowBuf As IRowBuffer
            Dim sDistName As String
            Dim nDistNum As Integer = m_pActivePlan.CurrentDistrictNumber

            sDistName = m_pActivePlan.CurrentDistrictName

            ' The insert cursor is opened only with history on; the same test guards each use of
            ' it and of pRowBuf below.
            If m_EnableTransactions Then pInsCursor = pTransTab.Insert(True)

            pQF = New QueryFilter
            pQF.WhereClause = sSelJoinSQL
            pQF.SubFields = "*"

            ' Update cursor without recycling, over the selected units only; each row is written
            ' back with UpdateRow and released right after.
            pUpdCursor = pTable.Update(pQF, False)
            pRow = pUpdCursor.NextRow

            Dim vSGID, vFromID As Object
            ' Field indexes are looked up once before the loop and reused for every row.
            Dim nDistIdFld As Integer = pTable.FindField("DIST_ID")
            Dim nDistNameFld As Integer = pTable.FindField("DIST_NAME")

            If m_EnableTransactions Then pRowBuf = pTransTab.CreateRowBuffer

            Do While Not pRow Is Nothing
                If m_EnableTransactions Then
                    ' History values are taken by position: field 0 of the plan row goes to the
                    ' key column and field 1 to FROM_ID, matching the order CreateTransactionTable
                    ' gives the history table (TRANS_ID, key, FROM_ID, TO_ID). The plan table's
                    ' first two fields therefore decide what undo restores.
                    vSGID = pRow.Value(0)
                    vFromID = pRow.Value(1)
                    pRowBuf.Value(0) = m_CurrentTransaction
                    pRowBuf.Value(1) = vSGID
                    pRowBuf.Value(2) = vFromID
                    pRowBuf.Value(3) = nDistNum
                    pInsCursor.InsertRow(pRowBuf)
                End If

                ' The history row is inserted before the plan row is changed, so the values copied
                ' into it are those from before this commit.
                pRow.Value(nDistIdFld) = nDistNum
                pRow.Value(nDistNameFld) = sDistName
                pUpdCursor.UpdateRow(pRow)

                Marshal.FinalReleaseComObject(pRow)
                pRow = pUpdCursor.NextRow
            Loop

            ' Flushing pushes buffered inserts and updates to the tables before the cursors are
            ' released; the insert cursor is Nothing when history is off.
            If Not pInsCursor Is Nothing Then pInsCursor.Flush()
            pUpdCursor.Flush()

            If Not pUpdCursor Is Nothing Then Marshal.FinalReleaseComObject(pUpdCursor)
            If Not pInsCursor Is Nothing Then Marshal.FinalReleaseComObject(pInsCursor)

            nEndTime = Environment.TickCount

            pInsCursor = Nothing
            pQF = Nothing
            pUpdCursor = Nothing
            pRow = Nothing
            pRowBuf = Nothing
        Catch ex As Exception
            MsgBox("Error in SetTrans_PlanTables. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Transaction Tables")
        End Try
    End Sub

    ''' <summary>
    ''' Same assignment as the subquery overload, but for the units at 1-based positions nStart
    ''' through nEnd of colSelSGIDs, matched with the OR list from GetSelWhereClause. The insert
    ''' cursor and row buffer are always created here, while history rows are still written only
    ''' with transactions on.
    ''' </summary>
    Private Sub SetTrans_PlanTables(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef pTransTab As ITable, ByRef pTable As ITable, ByRef colSelSGIDs As System.Collections.ArrayList)
        Try
            Dim pInsCursor As ICursor
            Dim pQF As IQueryFilter
            Dim pUpdCursor As ICursor
            Dim pRow As IRow
            Dim sWhere As String
            Dim pRowBuf As IRowBuffer
            Dim sDistName As String
            Dim nDistNum As Integer = m_pActivePlan.CurrentDistrictNumber

            sDistName = m_pActivePlan.CurrentDistrictName

            pInsCursor = pTransTab.Insert(True)

            pQF = New QueryFilter
            sWhere = GetSelWhereClause(nStart, nEnd, colSelSGIDs)
            pQF.WhereClause = sWhere
            pQF.SubFields = "*"

            pUpdCursor = pTable.Update(pQF, False)
            pRow = pUpdCursor.NextRow

            Dim vSGID, vFromID As Object
            Dim nRowCount As Integer = 0

            pRowBuf = pTransTab.CreateRowBuffer

            Do While Not pRow Is Nothing
                If m_EnableTransactions Then
                    vSGID = pRow.Value(0)
                    vFromID = pRow.Value(1)
                    pRowBuf.Value(0) = m_CurrentTransaction
                    pRowBuf.Value(1) = vSGID
                    pRowBuf.Value(2) = vFromID
                    pRowBuf.Value(3) = nDistNum
                    pInsCursor.InsertRow(pRowBuf)
                End If

                ' Field indexes are looked up by name on every row here rather than once before
                ' the loop.
                pRow.Value(pRow.Fields.FindField("DIST_ID")) = nDistNum
                pRow.Value(pRow.Fields.FindField("DIST_NAME")) = sDistName
                pUpdCursor.UpdateRow(pRow)

                Marshal.FinalReleaseComObject(pRow)
                pRow = pUpdCursor.NextRow
                nRowCount = nRowCount + 1
            Loop

            pInsCursor.Flush()
            pUpdCursor.Flush()

            If Not pUpdCursor Is Nothing Then Marshal.FinalReleaseComObject(pUpdCursor)
            If Not pInsCursor Is Nothing Then Marshal.FinalReleaseComObject(pInsCursor)

            pInsCursor = Nothing
            pQF = Nothing
            pUpdCursor = Nothing
            pRow = Nothing
            pRowBuf = Nothing
        Catch ex As Exception
            MsgBox("Error in SetTrans_PlanTables. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Transaction Tables")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection and reloads the current statistics tab.
    ''' </summary>
    Public Sub ClearSelection()
        ClearSelection(True)
    End Sub

    ''' <summary>
    ''' Undoes any preview on the selected units, then empties the selection table. The reset has to
    ''' come first because ResetPlanTablePreview finds the units through that table. bUpdateStats
    ''' False skips reloading the form.
    ''' </summary>
    Public Sub ClearSelection(ByVal bUpdateStats As Boolean)
        Try
            Dim nStartTime As Integer = Environment.TickCount
            Dim nEndTime As Integer
            Dim pTable As ITable
            Dim sPlanTable As String = m_pActivePlan.PlanTable
            Dim sSelTable As String

            If m_SelectedFeatures Then
                pTable = m_pFWS.OpenTable(sPlanTable)
                ResetPlanTablePreview(pTable)
                m_SelectedFeatures = False
            End If

            sSelTable = "DX_SelectedFeatures_" & m_pActivePlan.PlanID
            DeleteRows(m_pFWS, sSelTable, Nothing)

            pTable = Nothing

            ' The index is set only when it differs, so the change handler raises OnTabChange only
            ' for a real tab change.
            If m_oTab.SelectedIndex <> 0 Then
                m_oTab.SelectedIndex = 0
            End If

            If bUpdateStats Then
                populateCurStatsForm()
            End If

            nEndTime = Environment.TickCount
        Catch ex As Exception
            MsgBox("Error in ClearSelection. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Clear Selection")
        End Try
    End Sub

    ''' <summary>
    ''' Copies DIST_ID/DIST_NAME into PROP_ID/PROP_NAME for each selected unit, so the proposed
    ''' district shown by a preview goes back to the committed one.
    ''' </summary>
    Private Sub ResetPlanTablePreview(ByRef pTable As ITable)
        Try
            Dim pQF As IQueryFilter = New QueryFilter
            Dim sWhere As String = m_pActivePlan.SGKeyFld & " IN (SELECT " & m_pActivePlan.SGKeyFld & " FROM DX_SelectedFeatures_" & m_pActivePlan.PlanID & ")"
            pQF.WhereClause = sWhere
            pQF.SubFields = "*"

            Dim pCursor As ICursor = pTable.Update(pQF, False)
            Dim pRow As IRow = pCursor.NextRow

            Dim nPropIdFld As Integer = pTable.FindField("PROP_ID")
            Dim nPropNameFld As Integer = pTable.FindField("PROP_NAME")
            Dim nDistIdFld As Integer = pTable.FindField("DIST_ID")
            Dim nDistNameFld As Integer = pTable.FindField("DIST_NAME")

            Do While Not pRow Is Nothing
                pRow.Value(nPropIdFld) = pRow.Value(nDistIdFld)
                pRow.Value(nPropNameFld) = pRow.Value(nDistNameFld)
                pCursor.UpdateRow(pRow)
                Marshal.FinalReleaseComObject(pRow)
                pRow = pCursor.NextRow
            Loop

            pQF = Nothing
            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
        Catch ex As Exception
            MsgBox("Error in ResetPlanTablePreview. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Reset Preview")
        End Try
    End Sub

    ''' <summary>
    ''' Same reset for the units at 1-based positions nStart through nEnd of colSelSGIDs, using the
    ''' OR list from GetSelWhereClause instead of the subquery.
    ''' </summary>
    Private Sub ResetPlanTablePreview(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef colSelSGIDs As System.Collections.ArrayList, ByRef pTable As ITable)
        Try
            Dim pQF As IQueryFilter = New QueryFilter
            Dim sWhere As String = GetSelWhereClause(nStart, nEnd, colSelSGIDs)
            pQF.WhereClause = sWhere
            pQF.SubFields = "*"

            Dim pCursor As ICursor = pTable.Update(pQF, False)
            Dim pRow As IRow = pCursor.NextRow

            Do While Not pRow Is Nothing
                pRow.Value(pRow.Fields.FindField("PROP_ID")) = pRow.Value(pRow.Fields.FindField("DIST_ID"))
                pRow.Value(pRow.Fields.FindField("PROP_NAME")) = pRow.Value(pRow.Fields.FindField("DIST_NAME"))
                pCursor.UpdateRow(pRow)
                Marshal.FinalReleaseComObject(pRow)
                pRow = pCursor.NextRow
            Loop

            pQF = Nothing
            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
        Catch ex As Exception
            MsgBox("Error in ResetPlanTablePreview. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Reset Preview")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the key value of every row from SelectedFeatures to the plan's selection table, as
    ''' text in its first field, then marks a selection as present and refreshes the statistics.
    ''' Rows already in the table stay until ClearSelection empties it. The cursor is read to its
    ''' end, and the caller's variable is set to Nothing through ByRef.
    ''' </summary>
    Public Function WriteSelection(ByRef SelectedFeatures As ICursor) As Boolean
        Dim nStartTime As Integer
        Dim nEndTime As Integer
        Dim pWS As IWorkspace
        Dim pTable As ITable
        Dim pFWS As IFeatureWorkspace
        Dim pInsCursor As ICursor
        Dim pRowBuf As IRowBuffer
        Dim sKeyFld As String
        Dim nPlanID As Integer
        Dim sSelTable As String
        Dim pWSEdit As IWorkspaceEdit
        Dim nCount As Integer

        Try
            nStartTime = Environment.TickCount
            WriteSelection = False

            sKeyFld = m_pActivePlan.SGKeyFld
            ' The workspace here comes from m_DxAdmin for the plan path, a separate reference from
            ' the m_pFWS the other methods share.
            m_DxAdmin.DXWSPath = m_pActivePlan.PlanWorkspacePath
            nPlanID = m_pActivePlan.PlanID
            sSelTable = "DX_SelectedFeatures_" & nPlanID

            pWS = m_DxAdmin.GetDxWorkspace(m_pActivePlan.PlanWorkspacePath)
            pWSEdit = pWS
            pWSEdit.StartEditing(False)
            pWSEdit.StartEditOperation()

            pFWS = pWS
            pTable = pFWS.OpenTable(sSelTable)
            pInsCursor = pTable.Insert(True)

            Dim pRow As IRow = SelectedFeatures.NextRow
            Dim sKeyValue As String
            ' The key field index is taken from the first row and reused for all rows, so every
            ' row in the cursor has to share that field layout; an empty cursor leaves it at -1
            ' and the loop never runs.
            Dim nKeyFldIdx As Integer = -1
            If Not pRow Is Nothing Then nKeyFldIdx = pRow.Fields.FindField(sKeyFld)

            pRowBuf = pTable.CreateRowBuffer

            Do While Not pRow Is Nothing
                ' CStr turns numeric keys into text, e.g. 1234 becomes "1234", so the selection
                ' table's first field receives a string whatever the key type.
                sKeyValue = CStr(pRow.Value(nKeyFldIdx))
                pRowBuf.Value(0) = sKeyValue
                pInsCursor.InsertRow(pRowBuf)
                pRow = SelectedFeatures.NextRow
            Loop

            pInsCursor.Flush()

            pWSEdit.StopEditOperation()
            pWSEdit.StopEditing(True)

            pWSEdit = Nothing
            pRow = Nothing
            If Not pInsCursor Is Nothing Then Marshal.FinalReleaseComObject(pInsCursor)
            pInsCursor = Nothing
            pRowBuf = Nothing
            pTable = Nothing
            pWS = Nothing
            pFWS = Nothing
            SelectedFeatures = Nothing

            m_SelectedFeatures = True
            WriteSelection = True

            populateCurStatsForm()
            If m_oTab.SelectedIndex <> 0 Then m_oTab.SelectedIndex = 0
            ' Refresh raises OnTabChange with the selected tab's caption, in addition to any event
            ' the index change above produced.
            Refresh()

            nEndTime = Environment.TickCount
        Catch ex As Exception
            MsgBox("Error in WriteSelection. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Write Selection")
        End Try

        Return WriteSelection
    End Function

    ''' <summary>
    ''' Shows a proposed assignment without committing it: selected units get the current district
    ''' in PROP_ID/PROP_NAME, DIST fields stay as they are, and the proposed statistics tab (index
    ''' 1) is loaded. Both edit operations sit in one edit session that is saved at the end.
    ''' </summary>
    Public Function PreviewSelection() As Boolean
        Dim pUpdCursor As ICursor

        Try
            PreviewSelection = False

            Dim sPlanTable As String = m_pActivePlan.PlanTable
            Dim sKeyFld As String = m_pActivePlan.SGKeyFld
            Dim pTable As ITable
            Dim pQF As IQueryFilter
            Dim pRow As IRow
            Dim nPlanID As Integer = m_pActivePlan.PlanID
            Dim pWSEdit As IWorkspaceEdit
            Dim pWS As IWorkspace = m_pFWS

            pWSEdit = pWS
            pWSEdit.StartEditing(False)

            pTable = m_pFWS.OpenTable(sPlanTable)

            Dim nDistIdFld As Integer = pTable.Fields.FindField("DIST_ID")
            Dim nDistNameFld As Integer = pTable.Fields.FindField("DIST_NAME")
            Dim nPropIdFld As Integer = pTable.Fields.FindField("PROP_ID")
            Dim nPropNameFld As Integer = pTable.Fields.FindField("PROP_NAME")

            ' Bring the district assignments in line with the proposed ones once
            If m_SyncPropId Then
                pWSEdit.StartEditOperation()
                pQF = New QueryFilter
                ' Only units with a positive PROP_ID are copied; units whose proposed id is 0,
                ' negative or null keep their committed district.
                pQF.WhereClause = "PROP_ID > 0"
                pQF.SubFields = "*"

                pUpdCursor = pTable.Update(pQF, False)
                pRow = pUpdCursor.NextRow

                Do While Not pRow Is Nothing
                    pRow.Value(nDistIdFld) = pRow.Value(nPropIdFld)
                    pRow.Value(nDistNameFld) = pRow.Value(nPropNameFld)
                    pUpdCursor.UpdateRow(pRow)
                    Marshal.FinalReleaseComObject(pRow)
                    pRow = pUpdCursor.NextRow
                Loop

                pUpdCursor.Flush()
                pWSEdit.StopEditOperation()
                ' Cleared only after the copy has finished; an exception above skips this line and
                ' leaves it True, so the next preview tries the copy again.
                m_SyncPropId = False
            End If

            pWSEdit.StartEditOperation()

            Dim sWhere As String = m_pActivePlan.SGKeyFld & " IN (SELECT " & m_pActivePlan.SGKeyFld & " FROM DX_SelectedFeatures_" & m_pActivePlan.PlanID & ")"
            SetPlanTablePreview(sWhere, pTable)

            pWSEdit.StopEditOperation()
            pWSEdit.StopEditing(True)

            pTable = Nothing
            pQF = Nothing
            pRow = Nothing
            If Not pUpdCursor Is Nothing Then Marshal.FinalReleaseComObject(pUpdCursor)
            pUpdCursor = Nothing

            frmPlanStatistics.GetInstance.PlanProperties = m_pActivePlan
            frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(1)
            m_oTab.SelectedIndex = 1

            PreviewSelection = True
        Catch ex As Exception
            MsgBox("Error in PreviewSelection. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Preview Selection")
        End Try

        Return PreviewSelection
    End Function

    ''' <summary>
    ''' Writes the plan's current district number and name into PROP_ID/PROP_NAME of every row
    ''' matching sWhereClause; the DIST fields are not touched, so the change stays a proposal until
    ''' committed.
    ''' </summary>
    Private Sub SetPlanTablePreview(ByRef sWhereClause As String, ByRef pTable As ITable)
        Try
            Dim pQF As IQueryFilter
            Dim nDistNum As Integer = m_pActivePlan.CurrentDistrictNumber
            Dim sDistName As String = m_pActivePlan.CurrentDistrictName

            pQF = New QueryFilter
            pQF.WhereClause = sWhereClause
            pQF.SubFields = "*"

            Dim nPropIdFld As Integer = pTable.FindField("PROP_ID")
            Dim nPropNameFld As Integer = pTable.FindField("PROP_NAME")

            Dim pCursor As ICursor = pTable.Update(pQF, False)
            Dim pRow As IRow = pCursor.NextRow

            Do While Not pRow Is Nothing
                pRow.Value(nPropIdFld) = nDistNum
                pRow.Value(nPropNameFld) = sDistName
                pCursor.UpdateRow(pRow)
                Marshal.FinalReleaseComObject(pRow)
                pRow = pCursor.NextRow
            Loop

            pCursor.Flush()

            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
        Catch ex As Exception
            MsgBox("Error in SetPlanTablePreview. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Preview")
        End Try
    End Sub

    ''' <summary>
    ''' Builds its own OR list from 0-based positions nBeginCounter through nEndCounter of colVals
    ''' and then sets PROP_ID/PROP_NAME like the other overload. Values are quoted with embedded
    ''' quotes doubled when pFld is a string field, and written bare otherwise. Positions 0 to 1 of
    ''' {"A","O'K"} with key GEOID give "GEOID = 'A' or GEOID = 'O''K'".
    ''' </summary>
    Private Sub SetPlanTablePreview(ByVal nBeginCounter As Integer, ByVal nEndCounter As Integer, ByRef pFld As IField, ByRef colVals As System.Collections.ArrayList, ByRef pTable As ITable)
        Dim sWhere As String
        Dim sKeyFld As String
        Dim sPlanTable As String
        Dim pQF As IQueryFilter
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim nDistNum As Integer
        Dim nCounter As Integer
        Dim sDistName As String
        Dim nRowCount As Integer

        Try
            nDistNum = m_pActivePlan.CurrentDistrictNumber
            sDistName = m_pActivePlan.CurrentDistrictName
            sPlanTable = m_pActivePlan.PlanTable
            sKeyFld = m_pActivePlan.SGKeyFld

            sWhere = ""
            For nCounter = nBeginCounter To nEndCounter
                ' Positions past the end of colVals stop the loop, and the last present value
                ' closes the clause without a trailing " or ", so a range longer than the list
                ' just ends early.
                If Not nCounter > colVals.Count - 1 Then
                    If nCounter = nEndCounter Or nCounter = colVals.Count - 1 Then
                        If pFld.Type = esriFieldType.esriFieldTypeString Then
                            sWhere = sWhere & sKeyFld & " = '" & Replace(Convert.ToString(colVals(nCounter)), "'", "''") & "'"
                        Else
                            sWhere = sWhere & sKeyFld & " = " & colVals(nCounter)
                        End If
                    Else
                        If pFld.Type = esriFieldType.esriFieldTypeString Then
                            sWhere = sWhere & sKeyFld & " = '" & Replace(Convert.ToString(colVals(nCounter)), "'", "''") & "' or "
                        Else
                            sWhere = sWhere & sKeyFld & " = " & colVals(nCounter) & " or "
                        End If
                    End If
                Else
                    Exit For
                End If
            Next nCounter

            pQF = New QueryFilter
            pQF.WhereClause = sWhere
            pQF.SubFields = "*"

            pCursor = pTable.Update(pQF, False)
            pRow = pCursor.NextRow

            Do While Not pRow Is Nothing
                pRow.Value(pRow.Fields.FindField("PROP_ID")) = nDistNum
                pRow.Value(pRow.Fields.FindField("PROP_NAME")) = sDistName
                pCursor.UpdateRow(pRow)
                Marshal.FinalReleaseComObject(pRow)
                pRow = pCursor.NextRow
                nRowCount = nRowCount + 1
            Loop

            pCursor.Flush()

            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            pRow = Nothing
        Catch ex As Exception
            MsgBox("Error in SetPlanTablePreview. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Preview")
        End Try
    End Sub

    ''' <summary>
    ''' Returns one text line per row of the named tab's list view, starting from the second row.
    ''' The value column is 1 when the plan's target field equals its universe field and 2
    ''' otherwise. An unknown tab name or no active plan gives an empty list; an empty tab name
    ''' returns Nothing because the result is never assigned.
    ''' </summary>
    Public Function TabStatistics(ByRef TabName As String) As System.Collections.ArrayList
        Try
            Dim lvStats As System.Windows.Forms.ListView = Nothing
            Dim nItem, nSubItem As Short
            Dim colStats As New System.Collections.ArrayList

            If Len(TabName) > 0 Then
                Dim sValue, sLabel As String

                Select Case TabName
                    Case "Current Statistics"
                        lvStats = frmPlanStatistics.GetInstance.lvCurrentStat
                    Case "Proposed Statistics"
                        lvStats = frmPlanStatistics.GetInstance.lvProposedStat
                    Case "Assignment Statistics"
                        lvStats = frmPlanStatistics.GetInstance.lvAssignmentStat
                End Select

                nSubItem = 1

                If IsNothing(lvStats) Then
                    TabStatistics = colStats
                    Exit Function
                End If

                If Not m_pActivePlan Is Nothing Then
                    If m_pActivePlan.TargetFieldName = m_pActivePlan.UniverseFieldName Then
                        nSubItem = 1
                    Else
                        nSubItem = 2
                    End If

                    For nItem = 1 To lvStats.Items.Count - 1
                        sValue = lvStats.Items(nItem).SubItems(nSubItem).Text
                        sLabel = lvStats.Items(nItem).SubItems(0).Text

                        ' With caption "District", label "3" and value "1200" the line reads
                        ' "District 3:1200", while label "0" gives "Unassigned:1200". The Text
                        ' comparison ignores case.
                        If StrComp(sLabel, "0", CompareMethod.Text) = 0 Then
                            sLabel = "Unassigned:" & sValue
                        Else
                            sLabel = m_pActivePlan.DistrictCaption & " " & sLabel & ":" & sValue
                        End If

                        colStats.Add(sLabel)
                    Next nItem
                End If

                TabStatistics = colStats
            End If
        Catch ex As Exception
            MsgBox("Error in TabStatistics. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Tab Statistics")
        End Try

        Return TabStatistics
    End Function

    ''' <summary>
    ''' Copies a statistics tab into a new in-memory table with a string NameField and integer
    ''' ValueField, taking the name from sub-item 1 and the value from sub-item 2 of every list row,
    ''' first row included. Each call creates a fresh in-memory workspace, so the returned tables
    ''' are independent. An unknown tab name returns the table with no rows.
    ''' </summary>
    Public Function TabStatisticsAsTable(ByRef TabName As String) As ITable
        Dim lvStats As System.Windows.Forms.ListView = Nothing
        Dim pWSFactory As IWorkspaceFactory = New InMemoryWorkspaceFactory
        Dim pWSName As IWorkspaceName = pWSFactory.Create("", "MyWorkspace", Nothing, 0)
        Dim pName As IName = pWSName
        Dim pWS As IWorkspace = pName.Open
        Dim pFWS As IFeatureWorkspace = pWS
        Dim pOCDesc As IObjectClassDescription = New ObjectClassDescription
        Dim pFieldsEdit As IFieldsEdit = New Fields
        Dim nFld As Long
        Dim pFieldEdit As IFieldEdit
        Dim pTable As ITable
        Dim nRow, nValueCol As Short
        Dim nValue As Integer
        Dim sName As String

        ' The object-class description supplies the fields a geodatabase table needs, such as its
        ' ObjectID, before the two custom fields are added.
        For nFld = 0 To pOCDesc.RequiredFields.FieldCount - 1
            pFieldsEdit.AddField(pOCDesc.RequiredFields.Field(nFld))
        Next nFld

        pFieldEdit = New Field
        pFieldEdit.Name_2 = "NameField"
        pFieldEdit.Type_2 = esriFieldType.esriFieldTypeString
        pFieldsEdit.AddField(pFieldEdit)

        pFieldEdit = New Field
        pFieldEdit.Name_2 = "ValueField"
        pFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
        pFieldsEdit.AddField(pFieldEdit)

        pTable = pFWS.CreateTable("StatsTable", pFieldsEdit, Nothing, Nothing, "")

        Select Case TabName
            Case "Current Statistics"
                lvStats = frmPlanStatistics.GetInstance.lvCurrentStat
            Case "Proposed Statistics"
                lvStats = frmPlanStatistics.GetInstance.lvProposedStat
            Case "Assignment Statistics"
                lvStats = frmPlanStatistics.GetInstance.lvAssignmentStat
        End Select

        nValueCol = 2

        If IsNothing(lvStats) Then
            Return pTable
        Else
            For nRow = 0 To lvStats.Items.Count - 1
                Dim pRow As IRow = pTable.CreateRow

                ' Whole-number text converts directly. Text such as "12.7" makes Convert.ToInt32
                ' throw; the fallback reads it as Decimal and truncates toward zero, giving 12.
                ' Text that neither path can read throws out of the method, since this is its only
                ' handler.
                Try
                    nValue = Convert.ToInt32(lvStats.Items(nRow).SubItems(2).Text)
                Catch ex As Exception
                    nValue = Decimal.ToInt32(CDec(lvStats.Items(nRow).SubItems(2).Text))
                End Try

                sName = lvStats.Items(nRow).SubItems(1).Text

                pRow.Value(pRow.Fields.FindField("ValueField")) = nValue
                pRow.Value(pRow.Fields.FindField("NameField")) = sName
                pRow.Store()
            Next nRow

            Return pTable
        End If
    End Function

    ''' <summary>
    ''' Reloads the current statistics tab for the active plan and selects it.
    ''' </summary>
    Public Sub populateCurStatsForm()
        frmPlanStatistics.GetInstance.PlanProperties = m_pActivePlan
        frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(0)
        m_oTab.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reloads tab 0, returns what LoadStatisticsForTabIndex reports, selects tab 0 and raises
    ''' OnTabChange with "Current Statistics" explicitly, so listeners hear of it even when tab 0
    ''' was already selected and no index change fired.
    ''' </summary>
    Public Function PopulateAllStatsForm() As Boolean
        PopulateAllStatsForm = True

        Dim nTabIndex As Short = frmPlanStatistics.GetInstance.vsIndexTabPlanStats.SelectedIndex
        If nTabIndex < 0 Then nTabIndex = 0

        m_oTab.TabPages(0).Focus()

        frmPlanStatistics.GetInstance.PlanProperties = m_pActivePlan
        PopulateAllStatsForm = frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(0)
        m_oTab.SelectedIndex = 0

        RaiseEvent OnTabChange("Current Statistics")
    End Function

    ''' <summary>
    ''' Hands a full statistics load to the form.
    ''' </summary>
    Public Sub LoadStatistics()
        frmPlanStatistics.GetInstance.LoadStatistics()
    End Sub

    ''' <summary>
    ''' Shows the form, then binds m_oTab and its change handler to the tab control of the instance
    ''' being shown.
    ''' </summary>
    Public Sub Show()
        frmPlanStatistics.GetInstance.Show()
        m_oTab = frmPlanStatistics.GetInstance.vsIndexTabPlanStats
    End Sub

    Public Sub CloseStatisticsForm()
        frmPlanStatistics.GetInstance.Hide()
        frmPlanStatistics.GetInstance.Close()
    End Sub

    ''' <summary>
    ''' Raises OnTabChange with the caption of the selected tab; when no tab is selected,
    ''' SelectedTab is Nothing and the Catch reports the error.
    ''' </summary>
    Public Sub Refresh()
        Try
            RaiseEvent OnTabChange(m_oTab.SelectedTab.Text)
        Catch ex As Exception
            MsgBox("Error in Refresh. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Refresh")
        End Try
    End Sub

    ''' <summary>
    ''' Maps tab indexes 0 to 2 to their captions; any other index returns Nothing.
    ''' </summary>
    Private Function GetTabName(ByRef tab_id As Short) As String
        Dim sTabName As String = Nothing

        Select Case tab_id
            Case 0
                sTabName = "Current Statistics"
            Case 1
                sTabName = "Proposed Statistics"
            Case 2
                sTabName = "Assignment Statistics"
        End Select

        Return sTabName
    End Function

    ''' <summary>
    ''' Same index-to-caption mapping as GetTabName, except that unknown indexes give an empty
    ''' string instead of Nothing before OnTabChange is raised.
    ''' </summary>
    Private Sub m_oTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles m_oTab.SelectedIndexChanged
        Dim sTabName As String = ""

        Select Case m_oTab.SelectedIndex
            Case 0
                sTabName = "Current Statistics"
            Case 1
                sTabName = "Proposed Statistics"
            Case 2
                sTabName = "Assignment Statistics"
        End Select

        RaiseEvent OnTabChange(sTabName)
    End Sub

    ''' <summary>
    ''' Replays one stored transaction on the plan table: bUndo selects FROM_ID to restore the
    ''' districts units had before it, otherwise TO_ID restores the district it assigned. For each
    ''' distinct district id among its history rows, all units with that id in that transaction get
    ''' it in DIST_ID and PROP_ID along with the matching name, so committed and proposed values
    ''' agree afterwards. The ComReleaser frees the tables and cursor when the Using block ends.
    ''' </summary>
    Private Sub ApplyTransaction(ByVal nTransID As Integer, ByVal bUndo As Boolean)
        Dim pWS As IWorkspace
        Dim pWSEdit As IWorkspaceEdit
        Dim pTransTable, pPlanTable As ITable
        Dim colSGIDs As System.Collections.ArrayList
        Dim pCursor As ICursor
        Dim pQF As IQueryFilter
        Dim pRow As IRow
        Dim sIDField As String
        Dim nDistID As Integer

        Try
            Using pComReleaser As New ESRI.ArcGIS.ADF.ComReleaser
                pWS = m_pFWS
                pWSEdit = pWS
                pWSEdit.StartEditing(False)
                pWSEdit.StartEditOperation()

                pTransTable = m_pFWS.OpenTable(m_TransactionTable)
                pPlanTable = m_pFWS.OpenTable(m_pActivePlan.PlanTable)
                pComReleaser.ManageLifetime(pTransTable)
                pComReleaser.ManageLifetime(pPlanTable)

                ' This list holds the district ids already applied, so each distinct district is
                ' written with one update query however many units share it.
                colSGIDs = New System.Collections.ArrayList

                pQF = New QueryFilter
                pQF.WhereClause = "TRANS_ID = " & nTransID
                pQF.SubFields = "*"

                pCursor = pTransTable.Search(pQF, True)
                pComReleaser.ManageLifetime(pCursor)

                ' Undo restores the previous district, redo the assigned one
                If bUndo Then
                    sIDField = "FROM_ID"
                Else
                    sIDField = "TO_ID"
                End If

                Dim nKeyFld As Short = pTransTable.Fields.FindField(m_pActivePlan.SGKeyFld)
                Dim nIDFld As Short = pTransTable.Fields.FindField(sIDField)

                Dim pPlan As IPlan = m_pActivePlan
                Dim pDistricts As IDxDistricts = pPlan.Districts
                Dim sDistName As String = Nothing

                pRow = pCursor.NextRow

                Dim nCounter As Integer
                Dim sWhere As String

                ' Each district the history rows name (FROM_ID for undo, TO_ID for redo) is written to
                ' its own units, once per district. If the transaction has no rows, nothing changes.
                Do Until pRow Is Nothing
                    ' The id value is converted with CInt, so the FROM_ID/TO_ID column has to hold
                    ' a number.
                    nDistID = CInt(pRow.Value(nIDFld))
                    If Not colSGIDs.Contains(nDistID) Then
                        colSGIDs.Add(nDistID)
                        sDistName = Nothing

                        ' Linear search of the plan's districts for the name; if no district has
                        ' that number, the name stays Nothing and is written as such.
                        For nCounter = 0 To pDistricts.DistrictCount - 1
                            If pDistricts.District(nCounter).DistrictNumber = nDistID Then
                                sDistName = pDistricts.District(nCounter).Name
                                Exit For
                            End If
                        Next nCounter

                        ' For example, key "GEOID", transaction 4 and undo to district 2 give "GEOID IN
                        ' (SELECT GEOID FROM DX_TRANSACTIONS WHERE TRANS_ID = 4 AND FROM_ID = 2)".
                        sWhere = m_pActivePlan.SGKeyFld & " IN (SELECT " & m_pActivePlan.SGKeyFld & " FROM " & m_TransactionTable & " WHERE TRANS_ID = " & nTransID & " AND " & sIDField & " = " & nDistID & ")"
                        ' SetTransTable updates DIST and PROP fields of the matched units together
                        ' inside the edit operation opened above.
                        SetTransTable(sWhere, pPlanTable, nDistID, sDistName)
                    End If
                    pRow = pCursor.NextRow
                Loop

                pWSEdit.StopEditOperation()
                pWSEdit.StopEditing(True)

                frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(2)
                ' Moving to tab 1 and back to 0 forces two index changes, so OnTabChange fires for
                ' the current statistics even when tab 0 was already selected.
                m_oTab.SelectedIndex = 1
                m_oTab.SelectedIndex = 0

                pWS = Nothing
                pWSEdit = Nothing
                pTransTable = Nothing
                pPlanTable = Nothing
                colSGIDs = Nothing
                pQF = Nothing
                pRow = Nothing
            End Using
        Catch ex As Exception
            MsgBox("Error in ApplyTransaction. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Apply Transaction")
        End Try
    End Sub

    ''' <summary>
    ''' Sets DIST_ID, PROP_ID, DIST_NAME and PROP_NAME of the units at 1-based positions nStart
    ''' through nEnd of colSGIDs, using an OR list of key values. An empty list stops the loop at
    ''' once; otherwise position nEnd or the list's last item ends the clause without " or ".
    ''' </summary>
    Private Sub SetTransTable(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef colSGIDs As System.Collections.ArrayList, ByRef pPlanTable As ITable, ByVal nAssignedDistID As Integer, ByVal sAssignedDistName As String)
        Try
            Dim pQF As IQueryFilter
            Dim nDistIdFld, nPropIdFld As Integer
            Dim pRow As IRow
            Dim pCursor As ICursor
            Dim sWhere As String = Nothing
            Dim nCounter As Integer
            Dim sPropNameFld, sDistNameFld As String

            For nCounter = nStart - 1 To nEnd - 1
                If colSGIDs.Count > 0 Then
                    If nCounter = nEnd - 1 Or nCounter = colSGIDs.Count - 1 Then
                        If m_pActivePlan.SGKeyFldType = esriFieldType.esriFieldTypeString Then
                            sWhere = sWhere & m_pActivePlan.SGKeyFld & " = '" & Replace(Convert.ToString(colSGIDs(nCounter)), "'", "''") & "'"
                        Else
                            sWhere = sWhere & m_pActivePlan.SGKeyFld & " = " & colSGIDs(nCounter)
                        End If
                    Else
                        If m_pActivePlan.SGKeyFldType = esriFieldType.esriFieldTypeString Then
                            sWhere = sWhere & m_pActivePlan.SGKeyFld & " = '" & Replace(Convert.ToString(colSGIDs(nCounter)), "'", "''") & "' or "
                        Else
                            sWhere = sWhere & m_pActivePlan.SGKeyFld & " = " & colSGIDs(nCounter) & " or "
                        End If
                    End If
                Else
                    Exit For
                End If
            Next nCounter

            pQF = New QueryFilter
            pQF.WhereClause = sWhere
            pQF.SubFields = "*"

            nDistIdFld = pPlanTable.Fields.FindField("DIST_ID")
            nPropIdFld = pPlanTable.Fields.FindField("PROP_ID")
            sPropNameFld = pPlanTable.Fields.FindField("PROP_NAME")
            sDistNameFld = pPlanTable.Fields.FindField("DIST_NAME")

            pCursor = pPlanTable.Update(pQF, False)
            pRow = pCursor.NextRow

            Do While Not pRow Is Nothing
                pRow.Value(nDistIdFld) = nAssignedDistID
                pRow.Value(nPropIdFld) = nAssignedDistID
                pRow.Value(sDistNameFld) = sAssignedDistName
                pRow.Value(sPropNameFld) = sAssignedDistName
                pCursor.UpdateRow(pRow)
                Marshal.FinalReleaseComObject(pRow)
                pRow = pCursor.NextRow
            Loop

            pQF = Nothing
            pRow = Nothing
            If pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
        Catch ex As Exception
            MsgBox("Error in SetTransTable. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Transaction Table")
        End Try
    End Sub

    ''' <summary>
    ''' Sets both committed and proposed district id and name on each row matched by
    ''' sJoinWhereClause; ApplyTransaction passes a subquery over the history table here.
    ''' </summary>
    Private Sub SetTransTable(ByRef sJoinWhereClause As String, ByRef pPlanTable As ITable, ByVal nAssignedDistID As Integer, ByVal sAssignedDistName As String)
        Dim pQF As IQueryFilter
        Dim nDistIdFld, nPropIdFld As Integer
        Dim pRow As IRow
        Dim pCursor As ICursor
        Dim nCount As Integer

        Try
            Using pComReleaser As New ESRI.ArcGIS.ADF.ComReleaser
                pQF = New QueryFilter
                pQF.WhereClause = sJoinWhereClause
                pQF.SubFields = "*"

                nDistIdFld = pPlanTable.Fields.FindField("DIST_ID")
                nPropIdFld = pPlanTable.Fields.FindField("PROP_ID")
                Dim sPropNameFld As String = pPlanTable.Fields.FindField("PROP_NAME")
                Dim sDistNameFld As String = pPlanTable.Fields.FindField("DIST_NAME")

                pCursor = pPlanTable.Update(pQF, False)
                pComReleaser.ManageLifetime(pCursor)

                pRow = pCursor.NextRow

                Do While Not pRow Is Nothing
                    pRow.Value(nDistIdFld) = nAssignedDistID
                    pRow.Value(nPropIdFld) = nAssignedDistID
                    pRow.Value(sDistNameFld) = sAssignedDistName
                    pRow.Value(sPropNameFld) = sAssignedDistName
                    pCursor.UpdateRow(pRow)
                    Marshal.FinalReleaseComObject(pRow)
                    pRow = pCursor.NextRow
                Loop

                pQF = Nothing
            End Using
        Catch ex As Exception
            MsgBox("Error in SetTransTable. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Transaction Table")
        End Try
    End Sub

    Private Sub TrimTransactionsNew()
    End Sub

    ''' <summary>
    ''' Deletes the transaction table by name if it exists; a missing table is not treated as an
    ''' error.
    ''' </summary>
    Private Sub DropTransactionTable()
        RemoveObject("TABLE", m_TransactionTable, m_pFWS)
    End Sub

    ''' <summary>
    ''' Defines the history table as TRANS_ID, the plan's key field with its own type and width,
    ''' FROM_ID and TO_ID, in that order. SetTrans_PlanTables fills row buffers by position 0 to 3,
    ''' so this column order has to stay. The three id columns share the same type code and width.
    ''' </summary>
    Private Sub CreateTransactionTable()
        Try
            Dim pFieldDefs As New FieldDefs
            Dim sKeyFld As String = m_pActivePlan.SGKeyFld
            Dim nKeyFldType As Short = m_pActivePlan.SGKeyFldType
            Dim nKeyFldWidth As Short = m_pActivePlan.SGKeyFldWidth

            pFieldDefs.Add("TRANS_ID", 1, 10)
            pFieldDefs.Add(sKeyFld, CInt(nKeyFldType), nKeyFldWidth)
            pFieldDefs.Add("FROM_ID", 1, 10)
            pFieldDefs.Add("TO_ID", 1, 10)

            UtilityFunctions.CreateNewTable(m_TransactionTable, m_pFWS, pFieldDefs)

            pFieldDefs = Nothing
        Catch ex As Exception
            MsgBox("Error in CreateTransactionTable. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Create Transaction Table")
        End Try
    End Sub

    ''' <summary>
    ''' Defaults for a new instance: no history, table name DX_TRANSACTIONS, and both m_SyncPropId
    ''' and m_SelectedFeatures True so that the first preview syncs PROP_ID into DIST_ID and the
    ''' first clear resets the PROP values. m_oTab is bound to the form's tab control here, and Show
    ''' binds it again.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_oTab = frmPlanStatistics.GetInstance.vsIndexTabPlanStats
        m_TransactionTable = "DX_TRANSACTIONS"
        m_CurrentTransaction = 0
        m_NumberOfTransactions = 0
        m_EnableTransactions = False
        m_SyncPropId = True
        m_SelectedFeatures = True
        m_DxAdmin = New DxAdmin_ado
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops the tab control and workspace references and closes the OLE DB connection when one is
    ''' open.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_oTab = Nothing
        m_pFWS = Nothing

        If Not m_pCnn Is Nothing Then
            m_pCnn.Close()
            m_pCnn = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Deletes rows of a named table inside its own edit session, saving when done. A Nothing
    ''' filter is replaced by an empty QueryFilter, which ClearTransactions and ClearSelection use
    ''' to empty the whole table. One specific COM error code ends the method without a message.
    ''' </summary>
    Private Sub DeleteRows(ByRef PWS As IWorkspace, ByVal sTableName As String, ByRef pQF As IQueryFilter)
        Dim pCursor As ICursor

        Try
            Dim nStartTime As Integer = Environment.TickCount
            Dim nEndTime As Integer
            Dim pFWS As IFeatureWorkspace = PWS
            Dim pWSEdit As IWorkspaceEdit = PWS

            pWSEdit.StartEditing(False)
            pWSEdit.StartEditOperation()

            Dim pTable As ITable = pFWS.OpenTable(sTableName)

            If pQF Is Nothing Then
                pTable.DeleteSearchedRows(New QueryFilter)
            Else
                pTable.DeleteSearchedRows(pQF)
            End If

            pWSEdit.StopEditOperation()
            pWSEdit.StopEditing(True)

            nEndTime = Environment.TickCount

            pFWS = Nothing
            pWSEdit = Nothing
            pTable = Nothing
            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
            pCursor = Nothing
            Dim pRow As IRow = Nothing
        Catch ex As Exception
            If Err.Number = -2147220655 Then
                Exit Sub
            End If
            MsgBox("Error in DeleteRows. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Delete Rows")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a dataset by name from pWorkspace only when a table of that name exists, so removing
    ''' a missing object does nothing. sObjectType is compared in upper case, so "table" and "TABLE"
    ''' both pick a table name object. One specific COM error code is passed over without a message.
    ''' </summary>
    Private Sub RemoveObject(ByVal sObjectType As String, ByVal sObjectName As String, ByRef pWorkspace As IWorkspace)
        Dim pTableName As ITableName
        Dim pFCName As IFeatureClassName
        Dim pDatasetName As IDatasetName

        Try
            pFCName = New FeatureClassName
            pTableName = New TableName

            If UCase(sObjectType) = "TABLE" Then
                pDatasetName = pTableName
            ElseIf UCase(sObjectType) = "FEATURECLASS" Then
                pDatasetName = pFCName
            End If

            Dim pFWSManage As IFeatureWorkspaceManage
            Dim pWSName As IWorkspaceName
            Dim pDataset As IDataset = pWorkspace

            pWSName = pDataset.FullName
            pDatasetName.WorkspaceName = pWSName
            pDatasetName.Name = sObjectName

            pFWSManage = pWorkspace

            Dim pWS2 As IWorkspace2 = pWorkspace

            If Not pDatasetName Is Nothing Then
                If pWS2.NameExists(esriDatasetType.esriDTTable, sObjectName) Then
                    pFWSManage.DeleteByName(pDatasetName)
                End If
            End If

            pTableName = Nothing
            pFCName = Nothing
            pDatasetName = Nothing
            pFWSManage = Nothing
            pWSName = Nothing
            pDataset = Nothing
        Catch ex As Exception
            If Err.Number = -2147220960 Then
                Exit Sub
            End If
            MsgBox("Error in RemoveObject. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Remove Object")
        End Try
    End Sub

    ''' <summary>
    ''' Reads every row of the plan's selection table and returns the key values that are not
    ''' DBNull, in cursor order. The cursor recycles its row object, and each value is copied out
    ''' before the next fetch reuses it.
    ''' </summary>
    Private Function GetSelectCollection() As System.Collections.ArrayList
        Try
            Dim pCursor As ICursor
            Dim pTable As ITable
            Dim pRow As IRow
            Dim nPlanID As Integer
            Dim sKeyFld As String = m_pActivePlan.SGKeyFld

            nPlanID = m_pActivePlan.PlanID
            pTable = m_pFWS.OpenTable("DX_SelectedFeatures_" & nPlanID)

            pCursor = pTable.Search(Nothing, True)
            pRow = pCursor.NextRow

            Dim vKeyValue As Object
            Dim colSGIDs As New System.Collections.ArrayList

            Do While Not pRow Is Nothing
                vKeyValue = pRow.Value(pRow.Fields.FindField(sKeyFld))
                If Not IsDBNull(vKeyValue) Then colSGIDs.Add(vKeyValue)
                pRow = pCursor.NextRow
            Loop

            GetSelectCollection = colSGIDs

            If Not pCursor Is Nothing Then Marshal.FinalReleaseComObject(pCursor)
        Catch ex As Exception
            MsgBox("Error in GetSelectCollection. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Get Selection Collection")
        End Try

        Return GetSelectCollection
    End Function

    ''' <summary>
    ''' Builds an OR list of equality tests on the key field for 1-based positions nStart through
    ''' nEnd of colSelSGIDs, quoting string keys and doubling embedded single quotes. The clause
    ''' closes without " or " at nEnd or at the list's last item. nStart 1, nEnd 3 and numeric keys
    ''' {10, 20, 30} on key BLK give "BLK = 10 or BLK = 20 or BLK = 30".
    ''' </summary>
    Private Function GetSelWhereClause(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef colSelSGIDs As System.Collections.ArrayList) As String
        Dim nCounter As Integer
        Dim sWhere As String = ""

        Try
            Dim sKeyFld As String = m_pActivePlan.SGKeyFld

            ' Positions shift to 0-based indexes here, so nStart 1 reads colSelSGIDs(0) and nEnd 3
            ' reads colSelSGIDs(2).
            For nCounter = nStart - 1 To nEnd - 1
                If m_pActivePlan.SGKeyFldType = esriFieldType.esriFieldTypeString Then
                    If nCounter = nEnd - 1 Or nCounter = colSelSGIDs.Count - 1 Then
                        sWhere = sWhere & sKeyFld & " = '" & Replace(Convert.ToString(colSelSGIDs(nCounter)), "'", "''") & "'"
                    Else
                        sWhere = sWhere & sKeyFld & " = '" & Replace(Convert.ToString(colSelSGIDs(nCounter)), "'", "''") & "' or "
                    End If
                Else
                    If nCounter = nEnd - 1 Or nCounter = colSelSGIDs.Count - 1 Then
                        sWhere = sWhere & sKeyFld & " = " & colSelSGIDs(nCounter)
                    Else
                        sWhere = sWhere & sKeyFld & " = " & colSelSGIDs(nCounter) & " or "
                    End If
                End If
            Next nCounter
        Catch ex As Exception
            MsgBox("Error in GetSelWhereClause. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Where Clause")
        End Try

        Return sWhere
    End Function

End Class
