Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports pelvaVan
Imports esriDistGenUM
Imports esriDistGenPlan

Friend Class frmAttQuery
    Inherits System.Windows.Forms.Form
    '**********************************************************************
    '
    ' Project: evraRen
    '
    ' Module: frmAttQuery
    '
    ' Description: Form module for the attribute query Visual Basic form
    '
    ' Revision History: See version control notes
    '
    '**********************************************************************

#Region "member variables"

    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension

    Private m_pPlanGeog As IFeatureLayer                ' points to the plan geography featurelayer
    Private m_pSourceGeog As IFeatureLayer              ' points to the source geography layer

    Private m_iFieldIndex As Short
    Private m_iRowCount As Short
    Private m_sWhereClause As String                    ' The string version of the WHERE clause

    Private m_sCensusName As String

    Private m_sFieldPrefix As String

    Private Const CLICK_FIELD As Integer = 0
    Private Const CLICK_EQUATION As Integer = 1
    Private Const CLICK_VALUE As Integer = 2

    Private m_iCurrentPosition As Integer

    Private m_pPlanProp As IPlanProperties

    Private m_bJoined As Boolean

    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\SelectionTools\frmAttQuery.frm"

#End Region

    Public Sub SetUp(ByRef pApp As IApplication)

        On Error GoTo ErrorHandler

        ' clear fields list
        lstFields.Items.Clear()

        ' Initialize the where clause string
        m_sWhereClause = ""

        m_pApp = pApp
        m_pDxExtension = GetPlanProperties(m_pApp)

        ' get plan geography layer
        Dim pPlan As IPlan = m_pDxExtension.Plan
        m_pPlanGeog = GetPlanGeographyLayer(m_pApp, pPlan)

        ' get the source geography layer
        m_pSourceGeog = pPlan.SourceGeography

        If m_pSourceGeog Is Nothing Then
            ' Returns before the plan properties are stored, so no join is made and the field list
            ' stays empty.
            MsgBox("The Source Geography layer has not been registered with the Plan", _
                        MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "error")
            Exit Sub
        End If

        m_pPlanProp = pPlan

        m_sCensusName = m_pPlanProp.CensusGeogTable

        ' create join if using census attribute table
        If Len(m_pPlanProp.CensusAttrTable) > 0 Then
            ' The join must exist before SetFields runs, because SetFields reads the display
            ' table. The joined census fields appear in the list only if it is built first.
            CreateJoin()
        End If

        ' then set the fields list
        SetFields()

        GoTo ExitSub

ErrorHandler:
        MsgBox("Error in SetUp. " & _
        "Error Number: " & Err.Number & ". " & _
        "Description: " & Err.Description)

ExitSub:
        pPlan = Nothing

    End Sub

    Private Sub cmdUnderScore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnderScore.Click
        UpdateWhereClause("_")
    End Sub

    Private Sub cmdAnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnd.Click
        UpdateWhereClause("And")
    End Sub

    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click

        Dim pTempQF As IQueryFilter
        Dim pFeatSel As IFeatureSelection
        Dim pSelSet As ISelectionSet

        Dim pMxDoc As IMxDocument
        Dim pActView As IActiveView, pMap As IMap

        ' check args
        If txtSQL.Text = "" Then
            MsgBox("No selection criteria was specified." & vbNewLine & _
                       "Please enter the selection parameters.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Select by Attributes")
            Exit Sub
        End If

        ' get the active view
        pMxDoc = m_pApp.Document
        pMap = pMxDoc.FocusMap
        pActView = DirectCast(pMap, IActiveView)

        ' cast the source geography layer to IFeatureSelection
        pFeatSel = m_pSourceGeog

        ' create new query filter
        pTempQF = New QueryFilter
        pTempQF.SubFields = "*"

        On Error GoTo ParseError

        ' set the where clause 
        ' exclude removed features
        pTempQF.WhereClause = "(" & txtSQL.Text & ")" & " AND " & _
            m_pPlanProp.PlanTable & ".LOCK_STATUS = 'UNLOCKED'"

        ' select using the existing TOC layers

        Me.Cursor = Cursors.WaitCursor

        ' SelectedIndex is passed straight through as the selection method. The item order added
        ' in Load (new, add, remove, select from) must stay aligned with esriSelectionResultEnum
        ' values 0 to 3.
        pFeatSel.SelectFeatures(pTempQF, cboMethod.SelectedIndex, False)

        pSelSet = pFeatSel.SelectionSet
        If pSelSet.Count > 0 Then
            ' m_bSelection records whether any feature of the source layer is selected after this
            ' query, counting the combined result for add and remove methods.
            m_bSelection = True
        Else
            m_bSelection = False
        End If

        ' update the UI
        UtilityFunctions.Update(m_pApp)

        Me.Cursor = Cursors.Default

        ' The query text is cleared only after a successful selection. On a parse error it is kept
        ' so the user can correct it.
        txtSQL.Text = ""

        GoTo CleanUp

ParseError:
        Dim iMsgButton As Integer

        iMsgButton = MsgBox("An error occurred during the search." & vbNewLine & _
            "Please check the SQL syntax and try again", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "SQL Error")

        ' set the cursor back to default
        Me.Cursor = Cursors.Default

CleanUp:
        pTempQF = Nothing
        pFeatSel = Nothing
        pActView = Nothing
        pMap = Nothing
        pMxDoc = Nothing
        pSelSet = Nothing

    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        ' clear out the SQL window and whereclause flag
        m_sWhereClause = ""
        Me.txtSQL.Text = m_sWhereClause
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' clear out the SQL window and whereclause flag
        m_sWhereClause = ""
        Me.txtSQL.Text = m_sWhereClause
        ' remove join before closing
        If Not m_pPlanProp Is Nothing AndAlso Len(m_pPlanProp.CensusAttrTable) > 0 Then
            ClearJoin()
        End If
        ' Closing only hides the dialog. The join is removed here, and a later SetUp recreates it
        ' and reloads the field list.
        Me.Hide()
    End Sub

    Private Sub cmdEqual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEqual.Click
        UpdateWhereClause("=")
    End Sub

    Private Sub cmdGreater_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGreater.Click
        UpdateWhereClause(">")
    End Sub

    Private Sub cmdGreaterEqual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGreaterEqual.Click
        UpdateWhereClause(">=")
    End Sub

    Private Sub cmdLeftParen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeftParen.Click
        UpdateWhereClause("(")
    End Sub

    Private Sub cmdLess_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLess.Click
        UpdateWhereClause("<")
    End Sub

    Private Sub cmdLessEqual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLessEqual.Click
        UpdateWhereClause("<=")
    End Sub

    Private Sub cmdLike_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLike.Click
        UpdateWhereClause("Like")
    End Sub

    Private Sub cmdNot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNot.Click
        UpdateWhereClause("Not")
    End Sub

    Private Sub cmdNotEqual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNotEqual.Click
        UpdateWhereClause("<>")
    End Sub

    Private Sub cmdOr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOr.Click
        UpdateWhereClause("Or")
    End Sub

    Private Sub cmdPercent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPercent.Click
        UpdateWhereClause("%")
    End Sub

    Private Sub cmdRightParen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRightParen.Click
        UpdateWhereClause(")")
    End Sub

    Private Sub Form_Initialize_Renamed()
        ' member variable initialization
        m_iFieldIndex = 9999
        m_iRowCount = 2000
    End Sub

    Private Sub frmAttQuery_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' initialize the selection type combo box ( the "Method" combobox)
        Me.cboMethod.Items.Add("Create a new selection")
        Me.cboMethod.Items.Add("Add to current selection")
        Me.cboMethod.Items.Add("Remove from current selection")
        Me.cboMethod.Items.Add("Select from current selection")
        Me.cboMethod.SelectedIndex = 0

    End Sub

    Private Sub frmAttQuery_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' clear out the SQL window and whereclause flag
        m_sWhereClause = ""
        Me.txtSQL.Text = m_sWhereClause
        If Not m_pPlanProp Is Nothing AndAlso Len(m_pPlanProp.CensusAttrTable) > 0 Then
            ClearJoin()
        End If
        Me.Hide()
        ' The original Cancel value is restored, so the form still closes after the join is
        ' removed, unless the close was already cancelled.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmAttQuery_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Drops the references to the application and plan layer once the form is gone; cmdClose_Click,
        ' which Mono runs after this, still reads the source layer and plan properties.
        m_pApp = Nothing
        m_pDxExtension = Nothing
        m_pPlanGeog = Nothing
    End Sub
    Private Sub lstFields_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstFields.DoubleClick

        Dim iFldIndex As Integer
        Dim pFields As IFields
        Dim pField As IField, pFLD1 As IField
        Dim pCursor As IFeatureCursor
        Dim sField As String, pDOT As IDisplayTable
        Dim pEnumVar As IEnumerator
        Dim pCurrent As Object, pDataS As IDataStatistics

        On Error Resume Next

        Cursor = Cursors.WaitCursor

        pDOT = m_pSourceGeog
        sField = lstFields.Text
        iFldIndex = pDOT.DisplayTable.Fields.FindField(sField)

        ' m_iFieldIndex caches the field whose values are listed. Double-clicking the same field
        ' again skips the reload but still inserts the field name. When FindField returns -1, the
        ' previous values stay listed.
        If m_iFieldIndex <> iFldIndex And iFldIndex > -1 Then
            lstValues.Items.Clear()
            Err.Clear()

            pCursor = pDOT.SearchDisplayTable(Nothing, False)

            ' get the unique values for the field
            ' use data stats class
            m_iFieldIndex = iFldIndex
            pFLD1 = pDOT.DisplayTable.Fields.Field(iFldIndex)
            pDataS = New DataStatistics
            pDataS.SampleRate = -1
            pDataS.SimpleStats = True
            pDataS.Field = sField
            pDataS.Cursor = pCursor
            pEnumVar = pDataS.UniqueValues
            pEnumVar.Reset()
            Do While pEnumVar.MoveNext()
                If pFLD1.Type = esriFieldType.esriFieldTypeString Then
                    ' String values are quoted here so a value can be inserted into the query as a
                    ' literal, e.g. 'ABC'.
                    If Convert.ToString(pEnumVar.Current) <> "" Then
                        pCurrent = "'" & pEnumVar.Current.ToString & "'"
                    Else
                        pCurrent = ""
                    End If
                Else
                    pCurrent = pEnumVar.Current
                End If
                ' Empty values are not listed.
                If pCurrent <> "" Then
                    lstValues.Items.Add(pCurrent)
                End If
            Loop
            If Err.Number <> 0 Then m_iFieldIndex = 9999

            ' sort the list of values
            If pFLD1.Type <> esriFieldType.esriFieldTypeString Then
                QSort(Me.lstValues, 0, lstValues.Items.Count - 1)
            End If

        End If

        Cursor = Cursors.Default

        ' The field name is inserted whether or not the value list was reloaded.
        UpdateWhereClause(VB6.GetItemString(lstFields, lstFields.SelectedIndex))


GoodExit:
        If Not pCursor Is Nothing Then
            ' Releases the cursor immediately instead of leaving the COM object for garbage
            ' collection.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        End If

        pFields = Nothing
        pField = Nothing
        pFLD1 = Nothing
        pCursor = Nothing
        pDOT = Nothing
        pEnumVar = Nothing
        pDataS = Nothing
    End Sub

    Private Sub lstValues_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstValues.DoubleClick

        ' Values are inserted exactly as listed, so string values already carry their quotes.
        UpdateWhereClause(VB6.GetItemString(lstValues, lstValues.SelectedIndex))

    End Sub

    Private Sub txtSQL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSQL.TextChanged
        m_sWhereClause = txtSQL.Text
    End Sub

    Private Sub CreateJoin()

        On Error GoTo ErrorHandler

        Dim pDOT As IDisplayTable, pTable As ITable, pFClass As IFeatureClass
        Dim pTable1 As ITable, pWSF As IFeatureWorkspace, pDS As IDataset
        Dim pMemRelFact As IMemoryRelationshipClassFactory
        Dim pRelClass As IRelationshipClass, pDRC As IDisplayRelationshipClass
        Dim sSourceKeyFld As String
        Dim sCensusKeyFld As String

        ' set the join fields
        sCensusKeyFld = m_pPlanProp.SGKeyFld
        sSourceKeyFld = m_pPlanProp.SAKeyFld

        ' open the census attribute table
        pFClass = m_pSourceGeog.FeatureClass
        pDS = pFClass
        pWSF = pDS.Workspace
        pTable = pWSF.OpenTable(m_pPlanProp.CensusAttrTable)

        ' Without the census attribute table the dialog continues with no join.
        If pTable Is Nothing Then Exit Sub

        ' get the census geography display table
        pDOT = m_pSourceGeog
        pTable1 = pDOT.DisplayTable

        pMemRelFact = GetMemoryRelClassFactory()
        ' The census attribute table is the origin side, keyed on SAKeyFld. The source layer's
        ' display table is the destination, keyed on SGKeyFld qualified with the census geography
        ' table name, one-to-many. The relationship exists only in memory, so nothing is written
        ' to the workspace.
        pRelClass = pMemRelFact.Open("DX_SGSAJoin", pTable, sSourceKeyFld, _
            pTable1, m_sCensusName & "." & sCensusKeyFld, "Forward", "Backward", esriRelCardinality.esriRelCardinalityOneToMany)

        pDRC = m_pSourceGeog
        pDRC.DisplayRelationshipClass(pRelClass, 1)
        m_bJoined = True

GoodExit:

        Exit Sub

ErrorHandler:

        MsgBox("Error in CreateJoin. " & _
        "Error Number: " & Err.Number & ". " & _
        "Description: " & Err.Description, MsgBoxStyle.Information, "Create Join")

        pDOT = Nothing
        pTable = Nothing
        pFClass = Nothing
        pDS = Nothing
        pWSF = Nothing
        pTable1 = Nothing
        pMemRelFact = Nothing
        pRelClass = Nothing
        pDRC = Nothing


    End Sub

    Private Function GetMemoryRelClassFactory() As IMemoryRelationshipClassFactory

        Dim pMemRelFact As IMemoryRelationshipClassFactory

        pMemRelFact = New MemoryRelationshipClassFactory
        GetMemoryRelClassFactory = pMemRelFact

        pMemRelFact = Nothing

    End Function

    Private Sub SetFields()

        Dim pFieldName As String
        Dim i As Integer
        Dim pDOT As IDisplayTable
        Dim pTable As ITable
        Dim pFld As IField

        pFieldName = m_pPlanProp.PlanTable

        pDOT = m_pSourceGeog
        pTable = pDOT.DisplayTable

        ' add the fields to the listbox
        For i = 0 To pTable.Fields.FieldCount - 1
            ' exclude OID field, Area & Perimeter fields, ST_ ID fields
            pFld = pTable.Fields.Field(i)
            ' exclude blob, geometry and OID fields
            If pFld.Type <> esriFieldType.esriFieldTypeBlob And _
                pFld.Type <> esriFieldType.esriFieldTypeGeometry And _
                pFld.Type <> esriFieldType.esriFieldTypeOID Then
                ' Fields named by their alias as shape measures, or ending in "_", "_ID",
                ' "RINGS_OK" or "RINGS_NOK", are kept out of the list.
                If UCase(pFld.Name) <> "OBJECTID" _
                    And UCase(pFld.AliasName) <> "SHAPE_AREA" _
                    And UCase(pFld.AliasName) <> "SHAPE_LENGTH" _
                    And UCase(pFld.AliasName) <> "AREA" _
                    And UCase(pFld.AliasName) <> "PERIMETER" _
                    And VB.Right(pFld.AliasName, 1) <> "_" _
                    And VB.Right(pFld.AliasName, 3) <> "_ID" _
                    And VB.Right(pFld.AliasName, 9) <> "RINGS_NOK" _
                    And VB.Right(pFld.AliasName, 8) <> "RINGS_OK" Then
                    ' Hides fields qualified with the plan table name. With PlanTable "PLAN",
                    ' "PLAN.DISTRICT" is hidden, but "PLANNER" and "DISTRICT" stay listed.
                    If Len(pFld.Name) > Len(pFieldName) + 1 Then
                        If UCase(VB.Left(pFld.Name, Len(pFieldName) + 1)) <> UCase(pFieldName) & "." Then
                            Me.lstFields.Items.Add(pTable.Fields.Field(i).Name)
                        End If
                    Else
                        Me.lstFields.Items.Add(pTable.Fields.Field(i).Name)
                    End If
                End If
            End If
        Next i

Cleanup:
        pDOT = Nothing
        pTable = Nothing
        pFld = Nothing

    End Sub

    Private Sub ClearJoin()

        On Error GoTo ErrorHandler

        If Not m_bJoined Then Exit Sub

        Dim pDOT As IDisplayTable, pTable As ITable
        Dim pDRC As IDisplayRelationshipClass
        Dim pRelTable As IRelQueryTable

        ' get the census geography display table
        pDOT = m_pSourceGeog
        pTable = pDOT.DisplayTable

        If TypeOf pTable Is IRelQueryTable Then
            pRelTable = pTable
            ' Unwraps the outermost join to reach the table it was built on.
            pTable = pRelTable.SourceTable
        End If

        pDRC = m_pSourceGeog

        ' Only a nested join is re-displayed here. When the table under the outermost join is a
        ' plain table, the join is removed from the layer.
        If TypeOf pTable Is IRelQueryTable Then
            pRelTable = pTable
            pDRC.DisplayRelationshipClass(pRelTable.RelationshipClass, 1)
        ElseIf Not pRelTable Is Nothing Then
            pDRC.DisplayRelationshipClass(Nothing, 1)
        End If
        m_bJoined = False

        GoTo GoodExit

ErrorHandler:
        MsgBox("ClearJoin Error " _
            & vbNewLine & "Line Number " & Erl() _
            & vbNewLine & "Error Description " & Err.Description _
            & vbNewLine & "Error Number " & Err.Number)

GoodExit:
        pDOT = Nothing
        pTable = Nothing
        pRelTable = Nothing
        pDRC = Nothing

    End Sub

    Private Sub ListUniqueValues(ByVal sFieldName As String)

        Dim pDS As IDataset, pFeatWorkspace As IFeatureWorkspace
        Dim pTempQDef As IQueryDef, pTempCursor As ICursor
        Dim pTempRow As IRow, pFld As IField
        Dim indx As Integer, MsgButton As Integer
        Dim bMsgAlreadyDisplayed As Boolean

        pDS = m_pSourceGeog.FeatureClass
        pFeatWorkspace = pDS.Workspace

        pTempQDef = pFeatWorkspace.CreateQueryDef()
        pTempQDef.Tables = pDS.Name
        ' Only the DISTINCT field is requested, so each row's Value(0) is that field.
        pTempQDef.SubFields = "DISTINCT(" & sFieldName & ")"

        pTempCursor = pTempQDef.Evaluate

        ' get the first row
        pTempRow = pTempCursor.NextRow

        bMsgAlreadyDisplayed = False
        indx = 0
        Do Until pTempRow Is Nothing

            pFld = pTempRow.Fields.Field(pTempRow.Fields.FindField(sFieldName))
            If pFld.Type = esriFieldType.esriFieldTypeString Then
                lstValues.Items.Add("'" & pTempRow.Value(0) & "'")
            Else
                lstValues.Items.Add(CStr(pTempRow.Value(0)))
            End If
            indx = indx + 1

            ' Past 300 distinct values the user is asked once whether to continue. Answering No
            ' stops filling the list with what has been read so far.
            If indx > 300 And Not bMsgAlreadyDisplayed Then
                ' only ask once if they want to cancel, or
                ' if indx ends up at unrealistic size
                MsgButton = MsgBox("More than 300 records found.  Press Yes to continue.", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Unique Values")

                ' see if they hit the No button
                If MsgButton = vbNo Then Exit Do

                ' set flag so that we won't ask them again
                bMsgAlreadyDisplayed = True

            End If

            pTempRow = pTempCursor.NextRow

        Loop

        ' Release
        If Not pTempCursor Is Nothing Then
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pTempCursor)
        End If

        pDS = Nothing
        pFeatWorkspace = Nothing
        pTempQDef = Nothing
        pTempCursor = Nothing
        pTempRow = Nothing
        pFld = Nothing

    End Sub

    Private Sub UpdateWhereClause(ByVal sNewElement As String)
        '   Determine whether a value is clicked on from the
        '   the field list, value list, or from the keyboard
        '   and handle it differently.
        '
        '   Field name - replace highlighted text with the name
        '                from the field list. If there is no
        '                highlighted text, add at the cursor
        '                position.
        '   Method String - The method string used for coding. Add at the
        '                   current cursor position.
        '   All other clicks - replace the highlighted text with
        '                      what was clicked on. If there is
        '                      no highlighted text, add at the
        '                      cursor position.

        Dim iCurrPosition, iSelLength As Integer
        Dim sLeftText, sRightText As String
        Dim iNewPosition As Integer

        iCurrPosition = txtSQL.SelectionStart
        iSelLength = txtSQL.SelectionLength

        'get the text to the left of the cursor
        sLeftText = VB.Left(txtSQL.Text, iCurrPosition)
        sRightText = VB.Right(txtSQL.Text, Len(txtSQL.Text) - (iCurrPosition + iSelLength))

        If Len(txtSQL.Text) = 0 Then
            txtSQL.Text = sNewElement
            iNewPosition = Len(sNewElement)
        Else
            'There is text in the text box
            If iSelLength > 0 Then
                'Some text is highlighted,replace w/ current selection
                txtSQL.Text = sLeftText & sNewElement & sRightText
                iNewPosition = iCurrPosition + Len(sNewElement)
            Else
                'No text highlighted, insert at current location
                'see if the current text is at the beginning, middle, or end
                If iCurrPosition = 0 Then
                    ' Wildcards and parentheses are inserted with no surrounding spaces so they
                    ' can sit inside a value or around an expression. For example, "%" after 'AB
                    ' gives 'AB%.
                    If sNewElement = "_" Or sNewElement = "%" Or sNewElement = "(" Or sNewElement = ")" Then
                        txtSQL.Text = sNewElement & txtSQL.Text
                        iNewPosition = iCurrPosition + Len(sNewElement)
                    Else
                        ' Operators, fields and values are separated by a single space, and the
                        ' existing text is trimmed first. With the cursor at 0 in "POP", clicking
                        ' "Not" gives "Not POP" with the cursor at 4.
                        txtSQL.Text = sNewElement & " " & Trim(txtSQL.Text)
                        iNewPosition = iCurrPosition + Len(sNewElement) + 1
                    End If
                ElseIf iCurrPosition = Len(txtSQL.Text) Then
                    If sNewElement = "_" Or sNewElement = "%" Or sNewElement = "(" Or sNewElement = ")" Then
                        txtSQL.Text = txtSQL.Text & sNewElement
                        iNewPosition = iCurrPosition + Len(sNewElement)
                    Else
                        ' With "POP" and the cursor at 3, clicking "=" gives "POP =" with the
                        ' cursor at 5.
                        txtSQL.Text = Trim(txtSQL.Text) & " " & sNewElement
                        iNewPosition = iCurrPosition + Len(sNewElement) + 1
                    End If
                Else
                    'text box has some text, current position is not at the beginning
                    'or end of the existing text
                    If sNewElement = "_" Or sNewElement = "%" Or sNewElement = "(" Or sNewElement = ")" Then
                        txtSQL.Text = sLeftText & sNewElement & sRightText
                        iNewPosition = iCurrPosition + Len(sNewElement)
                    Else
                        ' Both sides are trimmed so exactly one space separates each neighbour
                        ' from the new element.
                        txtSQL.Text = Trim(sLeftText) & " " & sNewElement & " " & Trim(sRightText)
                        iNewPosition = iCurrPosition + Len(sNewElement) + 1
                    End If
                End If
            End If
        End If

        m_sWhereClause = txtSQL.Text


        ' Focus is set before the caret is placed so the new position takes effect in the active
        ' text box.
        txtSQL.Focus()
        'Set the new position of the cursor
        txtSQL.SelectionStart = iNewPosition
        txtSQL.SelectionLength = 0

    End Sub

    Private Function Smaller(ByRef str1 As String, ByRef str2 As String) As Boolean

        ' Numeric values compare by value; other values compare length first, then text. For
        ' non-negative integers written without leading zeros this gives numeric order: "9" < "10", and "12" < "15".
        If IsNumeric(str1) And IsNumeric(str2) Then
            Smaller = CDbl(str1) < CDbl(str2)
        ElseIf Len(str1) < Len(str2) Then
            Smaller = True
        ElseIf Len(str1) > Len(str2) Then
            Smaller = False
        Else
            If str1 < str2 Then
                Smaller = True
            Else
                Smaller = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Items are read and written back as strings, so the listbox holds text after a swap.
    ''' </summary>
    Private Sub Swap(ByRef cbo As ListBox, ByRef i As Integer, ByRef j As Integer)
        Dim sTemp As String
        sTemp = VB6.GetItemString(cbo, i)
        VB6.SetItemString(cbo, i, VB6.GetItemString(cbo, j))
        VB6.SetItemString(cbo, j, sTemp)
    End Sub

    Private Sub QSort(ByRef cbo As ListBox, ByRef L As Integer, ByRef R As Integer)
        Dim i, j As Integer
        Dim X As String
        ' Pivot is the middle item. CInt rounds half to even, so L=0, R=3 gives (0+3)/2 = 1.5 and
        ' index 2.
        X = CStr(VB6.GetItemString(cbo, CInt((L + R) / 2)))

        i = L
        j = R

        ' Hoare-style partition: i stops at items not smaller than X, j at items not larger than
        ' X, and the pair is swapped. After the loop, items left of i are not larger than X and
        ' items right of j are not smaller.
        While i <= j
            While Smaller(VB6.GetItemString(cbo, i), X) And i <= j
                i = i + 1
            End While
            While Smaller(X, VB6.GetItemString(cbo, j)) And i <= j
                j = j - 1
            End While

            If i <= j Then
                Swap(cbo, i, j)
                i = i + 1
                j = j - 1
            End If
        End While

        If i < R Then QSort(cbo, i, R)
        If j > L Then QSort(cbo, L, j)

    End Sub

End Class
