Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Creates a new plan.
    ''' </summary>
    <ProgId("esriDistGenPF.CCreateNewPlan"), Guid("D2B89E81-C05F-400C-BC51-1D99AD3CBA98")> _
    Public Class CCreateNewPlan
        Implements ESRI.ArcGIS.SystemUI.ICommand

        ''' <summary>
        ''' Runs the Create New Plan dialog and builds a districting plan from what the user picks.
        ''' OnClick gathers the workspace, name, district count, caption and source picks into an
        ''' IPlanProperties object and passes it to CreatePlan. CreatePlan checks the object against
        ''' DX_PLAN_DATA, DX_SG and DX_SA, then creates the plan's tables, geography and queries,
        ''' records the plan and returns a document path. OnClick opens that document in the host.
        ''' CreatePlan calls VarSetsXml once the ideal population is known. m_pApp is the host
        ''' application passed to OnCreate, and OnClick and CreatePlan both use it.
        ''' </summary>
        Private m_pApp As IApplication

        ''' <summary>
        ''' COM needs this public parameterless constructor to create the registered command.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The empty getter returns Integer's default of 0; Checked and HelpContextID likewise
        ''' return their defaults.
        ''' </summary>
        ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
            Get

            End Get
        End Property

        ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
            Get
                ICommand_Caption = "Create New Plan..."
            End Get
        End Property

        ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                ICommand_Category = "Districting Tools"
            End Get
        End Property

        ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
            Get
            End Get
        End Property

        ''' <summary>
        ''' Always True, so the command never depends on an open document or a selection.
        ''' </summary>
        ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
                ICommand_Enabled = True
            End Get
        End Property

        ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
            Get

            End Get
        End Property

        ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
            Get
                ICommand_HelpFile = zallaRa.InitMain.g_sHelpFile
            End Get
        End Property

        ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
            Get
                ICommand_Message = "Create a new plan."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "CCreateNewPlan"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Create New Plan"
            End Get
        End Property

        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmAdmin("Create New Plan")
            Dim cboWS As ComboBox = frm.AddRow("Plan workspace:", New ComboBox)
            Dim txtName As TextBox = frm.AddRow("Plan name:", New TextBox)
            Dim numDist As NumericUpDown = frm.AddRow("Number of districts:", New NumericUpDown)
            Dim cboCaption As ComboBox = frm.AddRow("District caption:", New ComboBox)
            Dim cboSG As ComboBox = frm.AddRow("Source geography:", New ComboBox)
            Dim cboSA As ComboBox = frm.AddRow("Source attributes:", New ComboBox)
            ' The district count is limited to 1–999 and starts at 3; the lower bound keeps the
            ' divisor of IdealPop in CreatePlan above zero.
            numDist.Minimum = 1
            numDist.Maximum = 999
            numDist.Value = 3
            ' A default-style ComboBox also accepts typed text, so the caption is read from Text.
            ' PlanGeographyUtil keeps a two-letter caption whole and uses the first letter of any
            ' other: CD gives CD1, Ward gives W1.
            cboCaption.Items.AddRange(New String() {"District", "Ward", "Precinct", "Region", "AD", "CD", "ED", "SD"})
            cboCaption.SelectedIndex = 0
            ' This handler is wired before the workspace list is filled, so selecting the first
            ' workspace below fires it. Each change reopens the workspace, refills both source
            ' lists from DX_SG and DX_SA, and selects their first entries when there are any.
            AddHandler cboWS.SelectedIndexChanged, Sub()
                                                       Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(cboWS.Text)
                                                       cboSG.Items.Clear()
                                                       cboSG.Items.AddRange(SourceItems(pWS, "DX_SG", "SG").ToArray())
                                                       cboSA.Items.Clear()
                                                       cboSA.Items.AddRange(SourceItems(pWS, "DX_SA", "SA").ToArray())
                                                       If cboSG.Items.Count > 0 Then cboSG.SelectedIndex = 0
                                                       If cboSA.Items.Count > 0 Then cboSA.SelectedIndex = 0
                                                   End Sub
            cboWS.Items.AddRange(PlanWorkspaces())
            If cboWS.Items.Count > 0 Then cboWS.SelectedIndex = 0
            ' A plan is made only when the dialog is confirmed and both source lists have a
            ' selection. With no plan workspaces, or with empty DX_SG or DX_SA tables, nothing is
            ' made and no message is shown.
            If frm.ShowAdmin() And cboSG.SelectedIndex >= 0 And cboSA.SelectedIndex >= 0 Then
                Dim pPlan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
                pPlan.PlanWorkspacePath = cboWS.Text
                pPlan.PlanName = Trim(txtName.Text)
                pPlan.NumDistricts = numDist.Value
                pPlan.DistrictCaption = cboCaption.Text
                ' ItemID turns the chosen entry back into the ID that CreatePlan looks up in DX_SG
                ' and DX_SA.
                pPlan.CensusGeogID = ItemID(cboSG.Text)
                pPlan.CensusAttrID = ItemID(cboSA.Text)
                ' An empty result means either the checks failed, in which case CreatePlan has
                ' already warned the user, or the plan XML could not be saved.
                Dim sDoc As String = CreatePlan(pPlan)
                ' The new plan opens in the host.
                If sDoc <> "" Then m_pApp.OpenDocument(sDoc)
            End If
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Makes the plan named by pPlan (workspace, name, districts, caption, source geography and attributes) in its
        ''' workspace: plan table DX_PLAN_&lt;id&gt;, plan geography DX_GEOG_&lt;id&gt;, DX_SelectedFeatures_&lt;id&gt;,
        ''' the DX_STATS_CURR/ASGN/PROP_&lt;id&gt; queries, the DX_PLAN_DATA row, the plan XML and beside it the plan's
        ''' document. Returns the document's path, or "" when the plan cannot be made.
        ''' </summary>
        Public Function CreatePlan(ByVal pPlan As esriDistGenPlan.IPlanProperties) As String
            ' All lookups use this one workspace. DX_PLAN_DATA gets a row for each plan made here
            ' and supplies both the duplicate-name check and the next plan ID.
            Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(pPlan.PlanWorkspacePath)
            Dim pData As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_PLAN_DATA")
            Dim pSG As ESRI.ArcGIS.Geodatabase.IRow = FindRow(pWS.OpenTable("DX_SG"), "SG_NAME_ID", pPlan.CensusGeogID)
            Dim pSA As ESRI.ArcGIS.Geodatabase.IRow = FindRow(pWS.OpenTable("DX_SA"), "SA_NAME_ID", pPlan.CensusAttrID)
            ' Rejects an empty name, a name already in DX_PLAN_DATA, or IDs with no DX_SG or DX_SA
            ' row. VB's Or evaluates every operand, so the name lookup runs even for an empty
            ' name. Nothing has been written yet, so returning here leaves the workspace as it
            ' was.
            If pPlan.PlanName = "" Or Not FindRow(pData, "PLAN_NAME", pPlan.PlanName) Is Nothing Or pSG Is Nothing Or pSA Is Nothing Then
                MsgBox("The plan needs a new name, a source geography and source attributes.", MsgBoxStyle.Exclamation, "Create New Plan")
                Return ""
            End If
            ' The chosen DX_SG and DX_SA rows supply the source table names, key columns, universe
            ' and target columns, and their totals.
            pPlan.CensusGeogName = pSG.Value(pSG.Fields.FindField("SG_NAME"))
            pPlan.CensusGeogTable = pSG.Value(pSG.Fields.FindField("SG_TABLE_NAME"))
            pPlan.SGKeyFld = pSG.Value(pSG.Fields.FindField("SG_COLNAME"))
            pPlan.CensusAttrName = pSA.Value(pSA.Fields.FindField("SA_NAME"))
            pPlan.CensusAttrTable = pSA.Value(pSA.Fields.FindField("SA_TABLE_NAME"))
            pPlan.SAKeyFld = pSA.Value(pSA.Fields.FindField("SA_COLUMN_NAME"))
            pPlan.UniverseFieldName = pSA.Value(pSA.Fields.FindField("SA_UNIV_COLUMN"))
            pPlan.TargetFieldName = pSA.Value(pSA.Fields.FindField("SA_OPT_COLUMN"))
            pPlan.TotalPop = pSA.Value(pSA.Fields.FindField("SA_UNIV_TOTAL"))
            pPlan.TotalTargetValue = pSA.Value(pSA.Fields.FindField("SA_OPT_TOTAL"))
            ' Type 2: the geography holds the attributes; type 1: they come from their own table.
            pPlan.CensusGeogType = If(UCase(pPlan.CensusAttrTable) = UCase(pPlan.CensusGeogTable), 2, 1)
            ' VB's / gives a Double, so the ideal is not rounded: a target total of 100000 over 3
            ' districts gives 33333.33…, and VarSetsXml writes this value into each variable's
            ' SQL.
            pPlan.IdealPop = pPlan.TotalTargetValue / pPlan.NumDistricts
            ' Every per-plan object name carries this ID. An ID of 7 gives DX_PLAN_7, DX_GEOG_7,
            ' DX_STATS_CURR_7, DX_STATS_ASGN_7 and DX_STATS_PROP_7, and the stats table and the
            ' current-stats query share one name.
            pPlan.PlanID = NextID(pData, "PLAN_ID")
            pPlan.PlanTable = "DX_PLAN_" & pPlan.PlanID
            pPlan.PlanGeogTable = "DX_GEOG_" & pPlan.PlanID
            pPlan.PlanStatsTable = "DX_STATS_CURR_" & pPlan.PlanID
            pPlan.DXStatsCurrQuery = "DX_STATS_CURR_" & pPlan.PlanID
            pPlan.DXStatsASGNQuery = "DX_STATS_ASGN_" & pPlan.PlanID
            pPlan.DXStatsPRPSLQuery = "DX_STATS_PROP_" & pPlan.PlanID
            pPlan.DateCreated = Now
            pPlan.CreatedByName = elneVo.InitMain.g_sUserName
            pPlan.UserName = elneVo.InitMain.g_sUserName

            ' The plan table: one unassigned, unlocked row per source unit, key first and DIST_ID second.
            Dim pSource As ESRI.ArcGIS.Geodatabase.IFeatureClass = pWS.OpenFeatureClass(pPlan.CensusGeogTable)
            ' The plan table's key copies the source key's name, type and length, so its values
            ' match the source units' keys and PopulatePlanGeog can join on them.
            Dim pKey As ESRI.ArcGIS.Geodatabase.IField = pSource.Fields.Field(pSource.FindField(pPlan.SGKeyFld))
            pPlan.SGKeyFldType = pKey.Type
            pPlan.SGKeyFldWidth = pKey.Length
            ' NewFields takes name, type and length triples. The insert loop below writes buffer
            ' positions 0 to 5 in this same order, so the two must change together.
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pWS.CreateTable(pPlan.PlanTable, NewFields(New Object() {pKey.Name, pKey.Type, pKey.Length, "DIST_ID", 1, 4, "DIST_NAME", 4, 50, "PROP_ID", 1, 4, "PROP_NAME", 4, 50, "LOCK_STATUS", 4, 10}), Nothing, Nothing, "")
            ' A census of nested levels starts the plan at its top level; its cross-reference lies in this workspace's own schema.
            Dim nLevel As Integer = pSource.FindField("SUM_LEVEL")
            If nLevel >= 0 Then
                ' The lowest SUM_LEVEL value becomes MaxLevel: a source with levels 1, 2 and 3
                ' gives 1, and only its level-1 units enter the plan table. Without SUM_LEVEL,
                ' MaxLevel and State are not set here and every unit is used.
                pPlan.MaxLevel = ReadRows(pSource).Min(Function(r) CInt(r.Value(nLevel)))
                pPlan.State = "main"
            End If
            Dim pEdit As ESRI.ArcGIS.Geodatabase.IWorkspaceEdit = pWS
            ' The rows are inserted in an edit session without undo. The buffered insert cursor is
            ' flushed before StopEditing(True) saves the rows.
            pEdit.StartEditing(False)
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor = pTable.Insert(True)
            Dim pBuf As ESRI.ArcGIS.Geodatabase.IRowBuffer = pTable.CreateRowBuffer
            Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = pSource.Search(Nothing, False)
            Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature = pFCursor.NextFeature
            Do Until pFeat Is Nothing
                ' The cursor is advanced before Continue Do; without that step the loop would
                ' revisit the same feature forever.
                If nLevel >= 0 AndAlso CInt(pFeat.Value(nLevel)) <> pPlan.MaxLevel Then pFeat = pFCursor.NextFeature : Continue Do
                pBuf.Value(0) = pFeat.Value(pSource.FindField(pPlan.SGKeyFld))
                ' Every unit starts in district 0 and proposal 0, both named Unassigned, and is
                ' unlocked.
                pBuf.Value(1) = 0
                pBuf.Value(2) = "Unassigned"
                pBuf.Value(3) = 0
                pBuf.Value(4) = "Unassigned"
                pBuf.Value(5) = "UNLOCKED"
                pCursor.InsertRow(pBuf)
                pFeat = pFCursor.NextFeature
            Loop
            pCursor.Flush()
            pEdit.StopEditing(True)
            pWS.CreateTable("DX_SelectedFeatures_" & pPlan.PlanID, NewFields(New Object() {pPlan.SGKeyFld, 4, 50}), Nothing, Nothing, "")
            ' The plan geography starts empty, and PopulatePlanGeog fills it from the rows saved
            ' above. With every unit in district 0 and 3 districts, it gets four features: feature
            ' 0 is the union of all units, and 1 to 3 are empty. Passing True for a new plan stops
            ' it from refreshing a view.
            pWS.CreateFeatureClass(pPlan.PlanGeogTable, NewFields(New Object() {"OBJECTID", 6, 4, "SHAPE", 7, 0, "DIST_ID", 1, 4, "DIST_NAME", 4, 50}), Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "SHAPE", "")
            Dim pGeogUtil As New PlanGeographyUtil
            pGeogUtil.App = m_pApp
            pGeogUtil.PopulatePlanGeog(pPlan, True, False)

            ' This must follow the IdealPop calculation, because that value is put into each
            ' variable's SQL.
            pPlan.VarSetsXml = VarSetsXml(pWS, pPlan)
            ' The three stats queries are saved through DAO in the workspace file, each starting
            ' as a plain select of the plan table.
            Dim pDAOMgr As New elneVo.DAOMgr
            pDAOMgr.FileName = pPlan.PlanWorkspacePath
            pDAOMgr.OpenDB()
            For Each sQuery As String In New String() {pPlan.DXStatsCurrQuery, pPlan.DXStatsASGNQuery, pPlan.DXStatsPRPSLQuery}
                pDAOMgr.CreatePermQueryDef(sQuery, "SELECT * FROM " & pPlan.PlanTable)
            Next
            pDAOMgr.CloseDB()
            Dim pPW As New elneVo.PlanWorkspace
            ' Runs only after the three queries exist and every plan property, VarSetsXml
            ' included, has been filled.
            pPW.UpdateDxStatsView(pPlan)

            ' The DX_PLAN_DATA row is written after the tables exist. Later duplicate-name checks
            ' and RemoveSA's in-use check find it.
            InsertRow(pData, New String() {"PLAN_ID", "PLAN_NAME", "NUMBER_DIST", "SG_NAME_ID", "SA_NAME_ID"}, New Object() {pPlan.PlanID, pPlan.PlanName, pPlan.NumDistricts, pPlan.CensusGeogID, pPlan.CensusAttrID})
            pPlan.History = "<History> </History>"
            Dim pMgr As New elneVo.PlanManager
            pMgr.RecordPlanAction(elneVo.PlanManager.dxPlanAction.dxHistoryCreatePlan, pPlan, pPlan.PlanName)
            ' A failed save returns "" and the caller opens no document. The tables, queries and
            ' DX_PLAN_DATA row made above remain.
            If Not pPW.SavePlanXML(pPlan) Then Return ""

            ' The document sits beside the plan XML (&lt;workspace&gt;_dxm\&lt;plan&gt;.xml); its first line is its title.
            Dim sDoc As String = Left(pPlan.PlanWorkspacePath, Len(pPlan.PlanWorkspacePath) - 4) & elneVo.InitMain.g_sDXMSuffix & "\" & pPlan.PlanName & ".mxd"
            ' WriteAllText replaces any file of that name and needs its folder to exist already.
            System.IO.File.WriteAllText(sDoc, pPlan.PlanName & vbCrLf)
            Return sDoc
        End Function

        ' The plan's &lt;vars&gt; from its source attributes' DX_VARS rows, the ideal population put into DEV parts.
        Private Function VarSetsXml(ByVal pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByVal pPlan As esriDistGenPlan.IPlanProperties) As String
            Dim oDom As New System.Xml.XmlDocument
            Dim oVars As System.Xml.XmlElement = oDom.AppendChild(oDom.CreateElement("vars"))
            Dim pVars As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_VARS")
            ' Every DX_VARS row is read, and only those whose SA_NAME_ID matches the plan's source
            ' attributes become var elements. With no match the result is an empty vars element.
            For Each pRow As ESRI.ArcGIS.Geodatabase.IRow In ReadRows(pVars)
                If CInt(pRow.Value(pVars.FindField("SA_NAME_ID"))) = pPlan.CensusAttrID Then
                    Dim oVar As System.Xml.XmlElement = oVars.AppendChild(oDom.CreateElement("var"))
                    oVar.SetAttribute("name", pRow.Value(pVars.FindField("DXVAR")))
                    oVar.SetAttribute("type", pRow.Value(pVars.FindField("TYPE")))
                    oVar.SetAttribute("status", pRow.Value(pVars.FindField("STATUS")))
                    oVar.SetAttribute("description", pRow.Value(pVars.FindField("DESCRIPTION")))
                    ' The invariant culture always writes a period as the decimal separator, so
                    ' 33333.33… stays a valid SQL number under a comma-decimal locale.
                    oVar.SetAttribute("sqlpart", Replace(pRow.Value(pVars.FindField("SQLPART")), "%IDEAL_POPULATION%", pPlan.IdealPop.ToString(System.Globalization.CultureInfo.InvariantCulture)))
                End If
            Next
            Return oDom.OuterXml
        End Function

        ''' <summary>
        ''' The hook is the host application. It must arrive before OnClick, which opens the new
        ''' document through it, and CreatePlan passes it to PlanGeographyUtil.
        ''' </summary>
        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
