' A dialog for choosing a plan to compare against, a source district from the current districts
' and a target district from the chosen plan, with the choices handed back through getter
' functions. The caller must call SetCompCandidates, SetDistricts and SetWorkspace before the form
' loads, because Load fills the lists from them. Picking a candidate looks up its numeric ID,
' opens that plan's feature class and refills the target combo. OK and Cancel both just hide the
' form, so the caller reads GetOk and the other getters afterwards.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Class frmPlanComparison
	Inherits System.Windows.Forms.Form
	Private m_bOk As Boolean
	Private m_iComparePlanID As Integer
	Private m_sFromDistrict As String
	Private m_sToDistrict As String
	Private m_sPlanName As String
	Private m_bDisplayStats As Boolean
	Private m_pWorkspace As IFeatureWorkspace
    Private m_pFC As IFeatureClass
    ''' <summary>
    ''' Each entry is an "ID:name" string. Splitting with a limit of 2 keeps colons inside the name,
    ''' so "42:North:Alt" gives ID "42" and name "North:Alt".
    ''' </summary>
    Private m_colCandidates As Collections.ArrayList
	Private m_pDxDistricts As esriDistGenPlan.IDxDistricts
    Private Sub cboFromDistrict_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFromDistrict.SelectedIndexChanged
        m_sFromDistrict = cboFromDistrict.Text
    End Sub
    Private Sub cboToDistrict_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboToDistrict.SelectedIndexChanged
        m_sToDistrict = cboToDistrict.Text
    End Sub
    Private Sub chkDisplayStats_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDisplayStats.CheckStateChanged
        If chkDisplayStats.CheckState = System.Windows.Forms.CheckState.Checked Then
			m_bDisplayStats = True
		Else
			m_bDisplayStats = False
		End If
	End Sub
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		m_bOk = False
		m_bDisplayStats = False
		m_iComparePlanID = 0
        Me.Hide()
    End Sub
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		' An ID of 0 means no candidate has been resolved, so OK then reports not accepted.
		If m_iComparePlanID = 0 Then
			m_bOk = False
        Else
			m_bOk = True
        End If
        Me.Hide()
    End Sub
	Public Function GetComparePlanID() As Integer
		GetComparePlanID = m_iComparePlanID
	End Function
	Public Function GetFromDistrict() As String
		GetFromDistrict = m_sFromDistrict
	End Function
    Public Function GetToDistrict() As String
        GetToDistrict = m_sToDistrict
    End Function
    Public Function GetOk() As Boolean
        GetOk = m_bOk
    End Function
    Public Function GetDisplayStats() As Boolean
        GetDisplayStats = m_bDisplayStats
    End Function
    Public Function GetCompareFeatureClass() As IFeatureClass
        GetCompareFeatureClass = m_pFC
    End Function
    Public Sub SetCompCandidates(ByRef pCandidates As Collections.ArrayList)
        m_colCandidates = pCandidates
    End Sub
    Public Sub SetDistricts(ByRef pDistricts As esriDistGenPlan.IDxDistricts)
        m_pDxDistricts = pDistricts
    End Sub
    ''' <summary>
    ''' The IWorkspace is implicitly converted to IFeatureWorkspace under Option Strict Off, so this
    ''' throws at run time if the object lacks that interface.
    ''' </summary>
    Public Sub SetWorkspace(ByRef pWorkspace As IWorkspace)
        m_pWorkspace = pWorkspace
    End Sub
    Private Sub frmPlanComparison_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        m_bOk = False
        m_iComparePlanID = 0
        ' Stats default to on until the checkbox's state changes.
        m_bDisplayStats = True

        ListCandidates()
        ListDistricts()
    End Sub
    Private Sub ListCandidates()
        Dim iCount As Integer
        Dim iPos As Integer
        Dim sVersion As String

        iCount = m_colCandidates.Count
        For iPos = 0 To iCount - 1
            sVersion = m_colCandidates(iPos)
            Dim arrVersion() As String = Split(sVersion, ":", 2)
            lstCandidates.Items.Add(arrVersion(1))
        Next
    End Sub
    Private Sub ListDistricts()
        Dim i As Integer
        For i = 0 To m_pDxDistricts.DistrictCount - 1
            cboFromDistrict.Items.Add(m_pDxDistricts.District(i).Name)
        Next
        ' Setting the index raises SelectedIndexChanged, which stores the first district name. An
        ' empty district list makes this assignment throw.
        cboFromDistrict.SelectedIndex = 0
    End Sub
    Private Sub ListCompareDistricts()
        Dim pFeat As IFeature
        Dim pFeatCur As IFeatureCursor

        ' The table name is built from the plan ID, so ID 42 opens "DXDATA.DXGEOG_42". The class
        ' is kept for GetCompareFeatureClass.
        m_pFC = m_pWorkspace.OpenFeatureClass("DXDATA.DXGEOG_" & m_iComparePlanID)
        pFeatCur = m_pFC.Search(Nothing, False)
        Try
            pFeat = pFeatCur.NextFeature

            ' Clearing stops districts from an earlier candidate piling up in the list.
            cboToDistrict.Items.Clear()
            Do While Not pFeat Is Nothing
                ' Each feature's DIST_NAME value becomes one target choice, in cursor order.
                cboToDistrict.Items.Add(pFeat.Value(pFeat.Fields.FindField("DIST_NAME")))
                pFeat = pFeatCur.NextFeature
            Loop
            If cboToDistrict.Items.Count > 0 Then
                ' This raises the combo's handler, so m_sToDistrict holds the first target without
                ' any user action.
                cboToDistrict.SelectedIndex = 0
            End If
        Finally
            If Not pFeatCur Is Nothing Then
                ' Releasing in Finally frees the COM cursor even when reading a feature fails.
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCur)
            End If
            pFeatCur = Nothing
        End Try
    End Sub
    Private Sub frmPlanComparison_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        m_colCandidates = Nothing
        m_pFC = Nothing
        m_pWorkspace = Nothing
        m_pDxDistricts = Nothing
    End Sub

    Private Sub lstCandidates_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCandidates.SelectedIndexChanged
        m_sPlanName = lstCandidates.Text
        GetPlanID()
        ListCompareDistricts()
    End Sub
    ''' <summary>
    ''' Finds the first entry whose name part equals the selected text. If nothing matches,
    ''' m_iComparePlanID keeps its previous value.
    ''' </summary>
    Private Sub GetPlanID()
        Dim i As Integer
        Dim iCount As Integer
        Dim sVersion As String
        Dim arrVersion() As String

        iCount = m_colCandidates.Count
        For i = 0 To iCount - 1
            sVersion = m_colCandidates(i)
            arrVersion = Split(sVersion, ":", 2)
            If arrVersion(1) = m_sPlanName Then
                ' The ID text is converted to Integer implicitly, so a non-numeric prefix throws
                ' here.
                m_iComparePlanID = arrVersion(0)
                Exit For
            End If
        Next
    End Sub
End Class
