' User control that holds a district combo box and a caption label. The owner sets PlanProperties
' and then calls Populate, which fills the list with "Unassigned" followed by the named districts
' and selects the plan's current district. Picking an item makes that district current in the
' plan, writes its name into the name columns of the plan table, and refreshes the statistics
' form. PlanReady runs at the start of both paths and re-caches the plan, districts and statistics
' from the extension.
Imports ESRI.ArcGIS.Geodatabase
Imports pelvaVan
Imports esriDistGenPlan
Imports elneVo

Public Class DistrictToolsComboBoxCtrl

    ''' <summary>
    ''' Set through PlanProperties; PlanReady casts it to IDxExtension, so it must be set before
    ''' Populate or any selection change.
    ''' </summary>
    Private m_pDxProperties As IDxProperties
    Private m_pPlanStatistics As PlanStatistics
    Private m_pPlan As IPlan
    Private m_pDistricts As IDxDistricts
    ''' <summary>
    ''' Becomes True only after the first Populate has set SelectedIndex, so the selection made
    ''' during that first fill does not reach the write path.
    ''' </summary>
    Private m_bEnableComboBox As Boolean
    Private m_iDistrictNumber As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property PlanProperties() As IDxProperties
        Set(ByVal value As IDxProperties)
            m_pDxProperties = value
            Dim pDxExtension As IDxExtension
            pDxExtension = m_pDxProperties

            ' When the extension is not valid, only the district list is dropped; the plan and
            ' statistics keep whatever was cached before.
            If pDxExtension.IsValid Then
                m_pPlanStatistics = pDxExtension.PlanStatistics
                m_pPlan = pDxExtension.Plan
                If Not m_pPlan Is Nothing Then
                    m_pDistricts = m_pPlan.Districts
                End If
            Else
                m_pDistricts = Nothing
            End If
        End Set
    End Property

    Public Function IsEnabled() As Boolean
        IsEnabled = m_bEnableComboBox
    End Function

    Public Sub Clear()
        cboDistrict.Items.Clear()

        Invalidate(True)
    End Sub

    Public Sub Populate()
        ' PlanReady also refreshes the cached plan and districts from the active plan before the
        ' list is built.
        If PlanReady() = False Then
            Exit Sub
        End If

        cboDistrict.Items.Clear()
        ' Index 0 is reserved for "Unassigned", which stands for district number 0.
        cboDistrict.Items.Add("Unassigned")

        If Not m_pPlan Is Nothing And Not m_pDistricts Is Nothing Then
            Dim iDistrict As Integer
            For iDistrict = 0 To m_pDistricts.DistrictCount - 1
                ' District number 0 is skipped because the "Unassigned" entry already covers it.
                If m_pDistricts.District(iDistrict).DistrictNumber <> 0 Then
                    cboDistrict.Items.Add(m_pDistricts.District(iDistrict).Name.ToString)
                End If
            Next iDistrict
            ' Assumes that district numbers line up with list positions: current district 3
            ' selects the fourth item, and district 0 selects "Unassigned".
            cboDistrict.SelectedIndex = m_pPlan.CurrentDistrictNumber

            m_bEnableComboBox = True
        End If

        Dim pPlanProps As IPlanProperties
        pPlanProps = m_pPlan
        If Not pPlanProps Is Nothing Then
            ' The label takes the plan's own word for a district; see SetCaption for the padding.
            SetCaption(pPlanProps.DistrictCaption)
        End If

        Invalidate(True)
    End Sub

    Private Sub cboDistrict_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDistrict.SelectedIndexChanged
        If PlanReady() = False Then
            Exit Sub
        End If
        Dim pPlanProps As IPlanProperties
        Dim pFWorkspace As IFeatureWorkspace
        Dim pDistTable As ITable
        Dim pQFilter As IQueryFilter
        Dim pFCursor As ICursor = Nothing
        Dim pFeat As IRow
        Dim pDxAdmin As DxAdmin_ado

        Try
        If m_bEnableComboBox = True And Not m_pPlan Is Nothing Then
            pPlanProps = m_pPlan
            pDxAdmin = New DxAdmin_ado
            pDxAdmin.DXWSPath = pPlanProps.PlanWorkspacePath
            pFWorkspace = pDxAdmin.GetDxWorkspace(pPlanProps.PlanWorkspacePath)

            pDxAdmin = Nothing
            ' Marks the statistics as stale before the current district changes.
            m_pDxProperties.StatsUpdated = False
            If cboDistrict.SelectedIndex = 0 Then
                m_pPlan.CurrentDistrictNumber = 0
                pPlanProps.CurrentDistrictName = "Unassigned"
            Else
                ' Combo item k is read from collection position k. This matches Populate's list
                ' when the district numbered 0 sits at position 0, since that is the one Populate
                ' skipped.
                m_pPlan.CurrentDistrictNumber = m_pDistricts.District(cboDistrict.SelectedIndex).DistrictNumber
                pPlanProps.CurrentDistrictName = m_pDistricts.District(cboDistrict.SelectedIndex).Name

                pDistTable = pFWorkspace.OpenTable(pPlanProps.PlanTable)
                pQFilter = New QueryFilterClass
                ' First pass: every plan-table row whose DIST_ID equals the new current number
                ' gets its DIST_NAME rewritten.
                pQFilter.WhereClause = "DIST_ID = " & m_pPlan.CurrentDistrictNumber
                pQFilter.SubFields = "*"
                ' A non-recycling update cursor, so each fetched row is its own object and can be
                ' updated and released one at a time.
                pFCursor = pDistTable.Update(pQFilter, False)
                pFeat = pFCursor.NextRow

                While Not pFeat Is Nothing
                    pFeat.Value(pFeat.Fields.FindField("DIST_NAME")) = pPlanProps.CurrentDistrictName
                    pFCursor.UpdateRow(pFeat)
                    ' Releases each COM row at once instead of waiting for garbage collection.
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeat)
                    pFeat = pFCursor.NextRow
                End While

                ' The first cursor is released before the second pass opens another cursor on the
                ' same table.
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)
                pFCursor = Nothing
                pQFilter = New QueryFilterClass
                ' Second pass: the same name is written to PROP_NAME on rows whose PROP_ID
                ' matches.
                pQFilter.WhereClause = "PROP_ID = " & m_pPlan.CurrentDistrictNumber
                pQFilter.SubFields = "*"
                pFCursor = pDistTable.Update(pQFilter, False)
                pFeat = pFCursor.NextRow

                While Not pFeat Is Nothing
                    pFeat.Value(pFeat.Fields.FindField("PROP_NAME")) = pPlanProps.CurrentDistrictName
                    pFCursor.UpdateRow(pFeat)
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeat)
                    pFeat = pFCursor.NextRow
                End While
                ' The statistics form is rebuilt only when a real district is chosen, not for
                ' "Unassigned".
                m_pPlanStatistics.PopulateAllStatsForm()
            End If
        End If

        Invalidate(True)

        Finally
        ' Releases the second cursor here, and also any cursor left open if an exception ended a
        ' pass early.
        If Not pFCursor Is Nothing Then
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)
        End If
        End Try
        pPlanProps = Nothing
        pFWorkspace = Nothing
        pDistTable = Nothing
        pQFilter = Nothing
        pFCursor = Nothing
        pFeat = Nothing
        pDxAdmin = Nothing
    End Sub

    Private Sub Form_Initialize_Renamed()
        m_bEnableComboBox = False
    End Sub

    Private Sub DistrictToolsComboBoxCtrl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        cboDistrict.Items.Clear()
    End Sub

    Private Sub Form_Terminate_Renamed()
        m_pDistricts = Nothing
        m_pPlan = Nothing
        m_pPlanStatistics = Nothing
        m_pDxProperties = Nothing
    End Sub

    Public Sub SetCaption(ByVal sCaption)
        ' Pads the caption for the label; for example, "District" becomes " District: ".
        lblCaption.Text = " " & sCaption & ": "
        Invalidate(True)
    End Sub

    ''' <summary>
    ''' Besides reporting validity, this re-caches the statistics, plan and districts. The plan
    ''' comes from PlanWorkspace.ActivePlan, whereas the PlanProperties setter uses Plan. When the
    ''' active plan is Nothing, the districts keep their earlier value and the result is still True.
    ''' </summary>
    Public Function PlanReady() As Boolean
        Dim pDxExtension As IDxExtension
        pDxExtension = m_pDxProperties

        If pDxExtension.IsValid Then
            m_pPlanStatistics = pDxExtension.PlanStatistics
            m_pPlan = pDxExtension.PlanWorkspace.ActivePlan
            If Not m_pPlan Is Nothing Then
                m_pDistricts = m_pPlan.Districts
            End If
            PlanReady = True
        Else
            PlanReady = False
        End If
    End Function

End Class
