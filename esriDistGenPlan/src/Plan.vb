' Holds one redistricting plan: a large set of descriptive and configuration values exposed
' through IPlanProperties, plus the map layers and district list exposed through IPlan. Callers
' fill the values through the property setters. LoadData then uses the table names, key field,
' plan name, district caption and district count to open the plan geography, census geography and
' plan table from a feature workspace, add them to the map and join the plan table to the census
' layer on the key field. While loading the plan layer, the district list is rebuilt from that
' layer's DIST_ID and DIST_NAME values, with district 0 first. Copy builds a new Plan that shares
' the same layers and carries most property values and a new district collection. LoadData and its
' helpers report errors in message boxes instead of raising them, and LoadData signals failure by
' returning False.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Registers the COM ProgId "Plan_NET.Plan", so COM clients can create this class by that name as
''' well as through IPlan and IPlanProperties.
''' </summary>
<System.Runtime.InteropServices.ProgId("Plan_NET.Plan")> _
Public Class Plan
    Implements IPlan
    Implements IPlanProperties

    ' esriDistGenNETDisp.dll
    Private m_pDistricts As IDxDistricts    ' Property Set
    ''' <summary>
    ''' Held by reference. SetSourceGeography sets it during LoadData, and the IPlan setter can also
    ''' set it. Copy hands the same layer object to the new plan, so changes to the layer show in
    ''' both plans.
    ''' </summary>
    Private m_pSourceGeography As IFeatureLayer    ' from Property Set...this layer can not be modified.
    ''' <summary>
    ''' Set by SetPlanGeography, which also rebuilds the district list from it, or directly by the
    ''' IPlan setter, which rebuilds nothing. Copy shares this same reference.
    ''' </summary>
    Private m_pPlanGeography As IFeatureLayer    ' from Property Set...this layer can not be modified.
    ''' <summary>
    ''' Backs CurrentDistrictNumber on both IPlan and IPlanProperties, so a value set through either
    ''' interface is read back through the other.
    ''' </summary>
    Private m_iCurrentDistrictNumber As Integer ' from Property Set ... initilaized as zero.

    ' new plan table esriDistGenPlanTable.dll
    Private m_iPlanID As Integer ' from PlanTable from Property Set
    ''' <summary>
    ''' LoadData assigns this as the display name of the plan geography layer it adds to the map.
    ''' </summary>
    Private m_sPlanName As String ' from PlanTable from Property Set
    Private m_sPlanDescription As String
    Private m_sYear As String ' from PlanTable from Property Set
    Private m_sState As String ' from PlanTable from Property Set
    ''' <summary>
    ''' SetDistricts creates NumDistricts + 1 entries, numbered 0 through NumDistricts, so it must
    ''' be set before LoadData runs. For example, 4 gives districts 0, 1, 2, 3 and 4.
    ''' </summary>
    Private m_iNumDistricts As Integer ' from PlanTable from Property Set
    ''' <summary>
    ''' SetDistricts matches this against a fixed set of captions to pick the prefix for generated
    ''' district names. Any caption not in that set falls back to "D".
    ''' </summary>
    Private m_sDistCaption As String ' from PlanTable from Property Set
    Private m_sPlanType As String ' from PlanTable from Property Set
    Private m_dTotalPop As Double ' from PlanTable from Property Set
    Private m_dIdealPop As Double ' from PlanTable from Property Set
    Private m_iCensusGeogID As Integer ' from PlanTable from Property Set
    ''' <summary>
    ''' LoadData assigns this as the display name of the census geography layer.
    ''' </summary>
    Private m_sCensusGeogName As String ' from PlanTable from Property Set
    Private m_iCensusAttrID As Integer ' from PlanTable from Property Set
    Private m_sCensusAttrName As String ' from PlanTable from Property Set
    Private m_datDateSubmitted As Date ' from PlanTable from Property Set
    Private m_datDateCreated As Date ' from PlanTable from Property Set
    Private m_sUserName As String ' from PlanTable from Property Set
    Private m_sUserOrg As String ' from PlanTable from Property Set
    Private m_sUserAddress As String ' from PlanTable from Property Set
    Private m_sUserPhone As String ' from PlanTable from Property Set
    Private m_sUserEmail As String ' from PlanTable from Property Set
    Private m_sUserFax As String ' from PlanTable from Property Set
    Private m_bIsArchived As Boolean ' from PlanTable from Property Set
    Private m_sAnalysis As String ' from PlanTable from Property Set
    Private m_sComments As String ' from PlanTable from Property Set
    Private m_sHistory As String ' from PlanTable from Property Set
    ''' <summary>
    ''' The name of the feature class that LoadData opens as the census geography layer. This layer
    ''' is the one that receives the join.
    ''' </summary>
    Private m_sCensusGeogTable As String ' from PlanTable from Property Set
    Private m_sCensusAttrTable As String ' from PlanTable from Property Set
    ''' <summary>
    ''' The name of the table that LoadData opens, adds to the map as a standalone table and joins
    ''' to the census layer.
    ''' </summary>
    Private m_sPlanTable As String ' from PlanTable from Property Set
    ''' <summary>
    ''' The name of the feature class that LoadData opens as the plan geography layer. SetDistricts
    ''' reads district numbers and names from this layer.
    ''' </summary>
    Private m_sPlanGeogTable As String ' from PlanTable from Property Set 
    ''' <summary>
    ''' Backs the CensusGeogType property. Copy does not carry it over.
    ''' </summary>
    Private m_nSGType As Short ' from PlanTable from Property Set
    Private m_sPlanStatsTable As String ' from PlanTable from Property Set
    ''' <summary>
    ''' m_sSADesc backs CensusAttrDesc and m_sSGDesc backs CensusGeogDesc. Neither is assigned in
    ''' Copy, so a copy keeps its starting value for both.
    ''' </summary>
    Private m_sSADesc As String ' from PlanTable from Property Set
    Private m_sSGDesc As String ' from PlanTable from Property Set

    ' new rev 20101015 esriDistGenLibPlanTable.dll
    Private m_iPlanSeries As Integer
    Private m_iPlanVersion As Integer
    Private m_iPlanGroupID As Integer
    Private m_sPlanGroupName As String
    Private m_sPlanGroupType As String
    Private m_sPlanGroupDesc As String
    Private m_sPlanGeogType As String
    Private m_iMaxLevel As Integer
    Private m_sCreatedByName As String
    Private m_sCreatedByOrg As String
    Private m_sSubmittedByName As String
    Private m_sSubmittedByOrg As String
    Private m_sSubmittedByAddress As String
    Private m_sSubmittedByPhone As String
    Private m_sSubmittedByEmail As String
    Private m_sSubmittedByFax As String
    Private m_sSAKeyFld As String
    ''' <summary>
    ''' LoadData uses this one field name on both sides of the join: as the key in the plan table
    ''' and as the key in the census layer's display table.
    ''' </summary>
    Private m_sSGKeyFld As String
    Private m_nSAKeyFldType As Short
    Private m_nSGKeyFldType As Short
    Private m_nSGKeyFldWidth As Integer
    ''' <summary>
    ''' Backs PlanWorkspacePath. LoadData opens everything through the workspace passed to it and
    ''' does not read this path.
    ''' </summary>
    Private m_sPlanWS As String

    ' new rev 20110209 to suport PlanGroup.dll
    Private m_sVarSetsXml As String
    Private m_sRowSetsXml As String

    ' plan stats queries  esriDistGenPlan.dll
    Private m_sPlanStatsASGN As String
    Private m_sPlanStatsCurr As String
    Private m_sPlanStatsPRPSL As String

    ' esriDistGenPlan.dll
    Private m_sUnivFldName As String
    Private m_sTargetFldName As String
    Private m_nTotalTargetValue As Double

    ' esriDistGenPlan.dll
    Private m_bDistrictsUpdated As Boolean

    ' esriDistGenPlan.dll
    Private m_sCurrDistName As String ' from Map Selection

    ' esriDistGenPlan.dll
    Private m_nSymType As Integer
    ''' <summary>
    ''' The symbology settings (type, colour XML, single colour XML, fill type) are only stored and
    ''' returned. They start as Nothing or 0 and are not carried over by Copy.
    ''' </summary>
    Private m_sColorXML As String
    Private m_sSingleColorXML As String
    Private m_nFillType As Integer

    ''' <summary>
    ''' Gives the listed fields a known starting value. DateCreated starts at today, the current
    ''' district's name "Unassigned" (district 0). Every other field listed here starts empty or
    ''' zero. Fields not listed keep the type default, so their strings stay Nothing until they are set.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' Makes the district collection exist from construction onward. SetDistricts calls
        ' DeleteAll on it, and IPlan.Districts returns it, before any load has happened.
        m_pDistricts = New DxDistricts  ' localize districts
        m_pPlanGeography = Nothing
        m_pSourceGeography = Nothing
        m_iPlanID = 0
        m_sPlanName = ""
        m_sYear = ""
        m_sState = ""
        m_iNumDistricts = 0
        m_sDistCaption = ""
        m_sPlanType = ""
        m_dTotalPop = 0
        m_dIdealPop = 0
        m_iCensusGeogID = 0
        m_sCensusGeogName = ""
        m_iCensusAttrID = 0
        m_sCensusAttrName = ""
        m_sCurrDistName = "Unassigned"
        ' Today carries the current date with a midnight time part. Copy later overwrites it with
        ' the source plan's value.
        m_datDateCreated = Today
        m_sUserName = ""
        m_sUserOrg = ""
        m_sUserAddress = ""
        m_sUserPhone = ""
        m_sUserEmail = ""
        m_sUserFax = ""
        m_bIsArchived = False
        m_sComments = ""
        m_sHistory = ""
        m_iPlanSeries = 0
        m_iPlanVersion = 0
        m_iPlanGroupID = 0
        m_sPlanGroupName = ""
        m_sPlanGroupType = ""
        m_sPlanGroupDesc = ""
        m_sPlanGeogType = ""
        m_iMaxLevel = 0
        m_sCreatedByName = ""
        m_sCreatedByOrg = ""
        m_sSubmittedByName = ""
        m_sSubmittedByOrg = ""
        m_sSubmittedByAddress = ""
        m_sSubmittedByPhone = ""
        m_sSubmittedByEmail = ""
        m_sSubmittedByFax = ""
        m_sVarSetsXml = ""
        m_sRowSetsXml = ""
    End Sub
    ''' <summary>
    ''' Every Plan, including the one Copy creates, passes through the same initializer. A new
    ''' instance therefore starts with a new district collection and the same default field values.
    ''' </summary>
    Public Sub New()

        Class_Initialize_Renamed()

    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pDistricts = Nothing
    End Sub

    ''' <summary>
    ''' The new Plan gets the same two layer references, the listed property values and a district
    ''' collection from CopyDistricts. Nothing is reloaded from the workspace.
    ''' </summary>
    Private Function IPlan_Copy() As IPlan Implements IPlan.Copy
        Dim pPlanCopy As IPlan
        Dim pPlanProps As IPlanProperties
        ' The constructor gives the copy its own empty district collection and today's
        ' DateCreated. Both are replaced a few lines down.
        pPlanCopy = New Plan
        With pPlanCopy
            ' These IPlan setters only store the references. Unlike LoadData, they do not set
            ' Selectable, turn off caching or rebuild districts. Both plans then point at the same
            ' layer objects.
            .PlanGeography = m_pPlanGeography
            .SourceGeography = m_pSourceGeography
        End With
        ' This is the same new object, viewed through its second interface, so the remaining
        ' values are assigned to it.
        pPlanProps = pPlanCopy
        ' Properties left out of this block keep the new instance's starting values. These include
        ' the description fields, the geography type, the key fields, the workspace path, the
        ' stats queries, the symbology settings, the universe and target fields, DistrictsUpdated
        ' and CurrentDistrictName, which therefore reads "Unassigned" on the copy.
        With pPlanProps
            .Analysis = Me.m_sAnalysis
            .CensusAttrID = Me.m_iCensusAttrID
            .CensusAttrName = Me.m_sCensusAttrName
            .CensusAttrTable = Me.m_sCensusAttrTable
            .CensusGeogID = Me.m_iCensusGeogID
            .CensusGeogName = Me.m_sCensusGeogName
            .CensusGeogTable = Me.m_sCensusGeogTable
            .Comments = Me.m_sComments
            .CreatedByName = Me.m_sCreatedByName
            .CreatedByOrg = Me.m_sCreatedByOrg
            .CurrentDistrictNumber = Me.m_iCurrentDistrictNumber
            .DateCreated = Me.m_datDateCreated
            .DateSubmitted = Me.m_datDateSubmitted
            .DistrictCaption = Me.m_sDistCaption
            ' Replaces the copy's empty collection with one built from this plan's districts in
            ' index order.
            .Districts = Me.CopyDistricts()
            .History = Me.m_sHistory
            .IdealPop = Me.m_dIdealPop
            .IsArchived = Me.m_bIsArchived
            .MaxLevel = Me.m_iMaxLevel
            .NumDistricts = Me.m_iNumDistricts
            .PlanDescription = Me.m_sPlanDescription
            .PlanGeogTable = Me.m_sPlanGeogTable
            .PlanGeogType = Me.m_sPlanGeogType
            .PlanGroupDesc = Me.m_sPlanGroupDesc
            .PlanGroupID = Me.m_iPlanGroupID
            .PlanGroupName = Me.m_sPlanGroupName
            .PlanGroupType = Me.m_sPlanGroupType
            .PlanID = Me.m_iPlanID
            .PlanName = Me.m_sPlanName
            .PlanSeries = Me.m_iPlanSeries
            .PlanStatsTable = Me.m_sPlanStatsTable
            .PlanTable = Me.m_sPlanTable
            .PlanType = Me.m_sPlanType
            .PlanVersion = Me.m_iPlanVersion
            .RowSetsXml = Me.m_sRowSetsXml
            .State = Me.m_sState
            .SubmittedByAddress = Me.m_sSubmittedByAddress
            .SubmittedByEmail = Me.m_sSubmittedByEmail
            .SubmittedByFax = Me.m_sSubmittedByFax
            .SubmittedByName = Me.m_sSubmittedByName
            .SubmittedByOrg = Me.m_sSubmittedByOrg
            .SubmittedByPhone = Me.m_sSubmittedByPhone
            .TotalPop = Me.m_dTotalPop
            .UserAddress = Me.m_sUserAddress
            .UserEmail = Me.m_sUserEmail
            .UserFax = Me.m_sUserFax
            .UserName = Me.m_sUserName
            .UserOrg = Me.m_sUserOrg
            .UserPhone = Me.m_sUserPhone
            .VarSetsXml = Me.m_sVarSetsXml
            .Year = Me.m_sYear
        End With
        ' The function result holds the reference to the new plan, so clearing the local variable
        ' on the next line does not release the returned copy.
        IPlan_Copy = pPlanCopy
        pPlanCopy = Nothing
    End Function

    ''' <summary>
    ''' Shares m_iCurrentDistrictNumber with IPlanProperties.CurrentDistrictNumber. No range check
    ''' is made against the district count.
    ''' </summary>
    Private Property IPlan_CurrentDistrictNumber() As Integer Implements IPlan.CurrentDistrictNumber
        Get
            IPlan_CurrentDistrictNumber = m_iCurrentDistrictNumber
        End Get
        Set(ByVal Value As Integer)
            m_iCurrentDistrictNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only through IPlan. Replacing the collection is possible only through
    ''' IPlanProperties.Districts.
    ''' </summary>
    Private ReadOnly Property IPlan_Districts() As IDxDistricts Implements IPlan.Districts
        Get
            IPlan_Districts = m_pDistricts
        End Get
    End Property

    ''' <summary>
    ''' Only stores the reference. The layer setup that LoadData does through SetPlanGeography is
    ''' not applied here.
    ''' </summary>
    Private Property IPlan_PlanGeography() As ESRI.ArcGIS.Carto.IFeatureLayer Implements IPlan.PlanGeography
        Get
            IPlan_PlanGeography = m_pPlanGeography
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Carto.IFeatureLayer)
            m_pPlanGeography = Value
        End Set
    End Property

    Private Property IPlan_SourceGeography() As ESRI.ArcGIS.Carto.IFeatureLayer Implements IPlan.SourceGeography
        Get
            IPlan_SourceGeography = m_pSourceGeography
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Carto.IFeatureLayer)
            m_pSourceGeography = Value
        End Set
    End Property

    Private Property Analysis() As String Implements IPlanProperties.Analysis
        Get
            Analysis = m_sAnalysis
        End Get
        Set(ByVal Value As String)
            m_sAnalysis = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusAttrDesc() As String Implements IPlanProperties.CensusAttrDesc
        Get
            IPlanProperties_CensusAttrDesc = m_sSADesc
        End Get
        Set(ByVal Value As String)
            m_sSADesc = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusAttrID() As Integer Implements IPlanProperties.CensusAttrID
        Get
            IPlanProperties_CensusAttrID = m_iCensusAttrID
        End Get
        Set(ByVal Value As Integer)
            m_iCensusAttrID = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusAttrName() As String Implements IPlanProperties.CensusAttrName
        Get
            IPlanProperties_CensusAttrName = m_sCensusAttrName
        End Get
        Set(ByVal Value As String)
            m_sCensusAttrName = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusAttrTable() As String Implements IPlanProperties.CensusAttrTable
        Get
            IPlanProperties_CensusAttrTable = m_sCensusAttrTable
        End Get
        Set(ByVal Value As String)
            m_sCensusAttrTable = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusGeogDesc() As String Implements IPlanProperties.CensusGeogDesc
        Get
            IPlanProperties_CensusGeogDesc = m_sSGDesc
        End Get
        Set(ByVal Value As String)
            m_sSGDesc = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusGeogID() As Integer Implements IPlanProperties.CensusGeogID
        Get
            IPlanProperties_CensusGeogID = m_iCensusGeogID
        End Get
        Set(ByVal Value As Integer)
            m_iCensusGeogID = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusGeogName() As String Implements IPlanProperties.CensusGeogName
        Get
            IPlanProperties_CensusGeogName = m_sCensusGeogName
        End Get
        Set(ByVal Value As String)
            m_sCensusGeogName = Value
        End Set
    End Property

    Private Property IPlanProperties_CensusGeogTable() As String Implements IPlanProperties.CensusGeogTable
        Get
            IPlanProperties_CensusGeogTable = m_sCensusGeogTable
        End Get
        Set(ByVal Value As String)
            m_sCensusGeogTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_nSGType, which has no value beyond the type default until it is set.
    ''' </summary>
    Private Property IPlanProperties_CensusGeogType() As Short Implements IPlanProperties.CensusGeogType
        Get
            IPlanProperties_CensusGeogType = m_nSGType
        End Get
        Set(ByVal Value As Short)
            m_nSGType = Value
        End Set
    End Property

    Private Property IPlanProperties_ColorsXML() As String Implements IPlanProperties.ColorsXML
        Get
            IPlanProperties_ColorsXML = m_sColorXML
        End Get
        Set(ByVal Value As String)
            m_sColorXML = Value
        End Set
    End Property

    Private Property IPlanProperties_Comments() As String Implements IPlanProperties.Comments
        Get
            IPlanProperties_Comments = m_sComments
        End Get
        Set(ByVal Value As String)
            m_sComments = Value
        End Set
    End Property

    Private Property IPlanProperties_CreatedByName() As String Implements IPlanProperties.CreatedByName
        Get
            IPlanProperties_CreatedByName = m_sCreatedByName
        End Get
        Set(ByVal Value As String)
            m_sCreatedByName = Value
        End Set
    End Property

    Private Property IPlanProperties_CreatedByOrg() As String Implements IPlanProperties.CreatedByOrg
        Get
            IPlanProperties_CreatedByOrg = m_sCreatedByOrg
        End Get
        Set(ByVal Value As String)
            m_sCreatedByOrg = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from CurrentDistrictNumber. Nothing in this class keeps the name and the
    ''' number in step.
    ''' </summary>
    Private Property IPlanProperties_CurrentDistrictName() As String Implements IPlanProperties.CurrentDistrictName
        Get
            IPlanProperties_CurrentDistrictName = m_sCurrDistName
        End Get
        Set(ByVal Value As String)
            m_sCurrDistName = Value
        End Set
    End Property

    Private Property IPlanProperties_CurrentDistrictNumber() As Integer Implements IPlanProperties.CurrentDistrictNumber
        Get
            IPlanProperties_CurrentDistrictNumber = m_iCurrentDistrictNumber
        End Get
        Set(ByVal Value As Integer)
            m_iCurrentDistrictNumber = Value
        End Set
    End Property

    Private Property IPlanProperties_DateCreated() As Date Implements IPlanProperties.DateCreated
        Get
            IPlanProperties_DateCreated = m_datDateCreated
        End Get
        Set(ByVal Value As Date)
            m_datDateCreated = Value
        End Set
    End Property

    Private Property IPlanProperties_DateSubmitted() As Date Implements IPlanProperties.DateSubmitted
        Get
            IPlanProperties_DateSubmitted = m_datDateSubmitted
        End Get
        Set(ByVal Value As Date)
            m_datDateSubmitted = Value
        End Set
    End Property

    Private Property IPlanProperties_DistrictCaption() As String Implements IPlanProperties.DistrictCaption
        Get
            IPlanProperties_DistrictCaption = m_sDistCaption
        End Get
        Set(ByVal Value As String)
            m_sDistCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the held collection by reference. A later LoadData calls DeleteAll and
    ''' AddDistrict on whatever collection is held at that time, including one a caller passed in
    ''' here.
    ''' </summary>
    Private Property IPlanProperties_Districts() As IDxDistricts Implements IPlanProperties.Districts
        Get
            IPlanProperties_Districts = m_pDistricts
        End Get
        Set(ByVal Value As IDxDistricts)
            m_pDistricts = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned. No code in this class sets or reads it.
    ''' </summary>
    Private Property IPlanProperties_DistrictsUpdated() As Boolean Implements IPlanProperties.DistrictsUpdated
        Get
            IPlanProperties_DistrictsUpdated = m_bDistrictsUpdated
        End Get
        Set(ByVal Value As Boolean)
            m_bDistrictsUpdated = Value
        End Set
    End Property

    Private Property IPlanProperties_DXStatsASGNQuery() As String Implements IPlanProperties.DXStatsASGNQuery
        Get
            IPlanProperties_DXStatsASGNQuery = m_sPlanStatsASGN
        End Get
        Set(ByVal Value As String)
            m_sPlanStatsASGN = Value
        End Set
    End Property

    Private Property IPlanProperties_DXStatsCurrQuery() As String Implements IPlanProperties.DXStatsCurrQuery
        Get
            IPlanProperties_DXStatsCurrQuery = m_sPlanStatsCurr
        End Get
        Set(ByVal Value As String)
            m_sPlanStatsCurr = Value
        End Set
    End Property

    Private Property IPlanProperties_DXStatsPRPSLQuery() As String Implements IPlanProperties.DXStatsPRPSLQuery
        Get
            IPlanProperties_DXStatsPRPSLQuery = m_sPlanStatsPRPSL
        End Get
        Set(ByVal Value As String)
            m_sPlanStatsPRPSL = Value
        End Set
    End Property

    Private Property IPlanProperties_FillType() As Integer Implements IPlanProperties.FillType
        Get
            IPlanProperties_FillType = m_nFillType
        End Get
        Set(ByVal Value As Integer)
            m_nFillType = Value
        End Set
    End Property

    Private Property IPlanProperties_History() As String Implements IPlanProperties.History
        Get
            IPlanProperties_History = m_sHistory
        End Get
        Set(ByVal Value As String)
            m_sHistory = Value
        End Set
    End Property

    Private Property IPlanProperties_IdealPop() As Double Implements IPlanProperties.IdealPop
        Get
            IPlanProperties_IdealPop = m_dIdealPop
        End Get
        Set(ByVal Value As Double)
            m_dIdealPop = Value
        End Set
    End Property

    Private Property IPlanProperties_IsArchived() As Boolean Implements IPlanProperties.IsArchived
        Get
            IPlanProperties_IsArchived = m_bIsArchived
        End Get
        Set(ByVal Value As Boolean)
            m_bIsArchived = Value
        End Set
    End Property

    Private Property IPlanProperties_MaxLevel() As Integer Implements IPlanProperties.MaxLevel
        Get
            IPlanProperties_MaxLevel = m_iMaxLevel
        End Get
        Set(ByVal Value As Integer)
            m_iMaxLevel = Value
        End Set
    End Property

    Private Property IPlanProperties_NumDistricts() As Integer Implements IPlanProperties.NumDistricts
        Get
            IPlanProperties_NumDistricts = m_iNumDistricts
        End Get
        Set(ByVal Value As Integer)
            m_iNumDistricts = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanDescription() As String Implements IPlanProperties.PlanDescription
        Get
            IPlanProperties_PlanDescription = m_sPlanDescription
        End Get
        Set(ByVal Value As String)
            m_sPlanDescription = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGeogTable() As String Implements IPlanProperties.PlanGeogTable
        Get
            IPlanProperties_PlanGeogTable = m_sPlanGeogTable
        End Get
        Set(ByVal Value As String)
            m_sPlanGeogTable = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGeogType() As String Implements IPlanProperties.PlanGeogType
        Get
            IPlanProperties_PlanGeogType = m_sPlanGeogType
        End Get
        Set(ByVal Value As String)
            m_sPlanGeogType = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGroupDesc() As String Implements IPlanProperties.PlanGroupDesc
        Get
            IPlanProperties_PlanGroupDesc = m_sPlanGroupDesc
        End Get
        Set(ByVal Value As String)
            m_sPlanGroupDesc = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGroupID() As Integer Implements IPlanProperties.PlanGroupID
        Get
            IPlanProperties_PlanGroupID = m_iPlanGroupID
        End Get
        Set(ByVal Value As Integer)
            m_iPlanGroupID = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGroupName() As String Implements IPlanProperties.PlanGroupName
        Get
            IPlanProperties_PlanGroupName = m_sPlanGroupName
        End Get
        Set(ByVal Value As String)
            m_sPlanGroupName = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanGroupType() As String Implements IPlanProperties.PlanGroupType
        Get
            IPlanProperties_PlanGroupType = m_sPlanGroupType
        End Get
        Set(ByVal Value As String)
            m_sPlanGroupType = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanID() As Integer Implements IPlanProperties.PlanID
        Get
            IPlanProperties_PlanID = m_iPlanID
        End Get
        Set(ByVal Value As Integer)
            m_iPlanID = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanName() As String Implements IPlanProperties.PlanName
        Get
            IPlanProperties_PlanName = m_sPlanName
        End Get
        Set(ByVal Value As String)
            m_sPlanName = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanSeries() As Integer Implements IPlanProperties.PlanSeries
        Get
            IPlanProperties_PlanSeries = m_iPlanSeries
        End Get
        Set(ByVal Value As Integer)
            m_iPlanSeries = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanStatsTable() As String Implements IPlanProperties.PlanStatsTable
        Get
            IPlanProperties_PlanStatsTable = m_sPlanStatsTable
        End Get
        Set(ByVal Value As String)
            m_sPlanStatsTable = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanTable() As String Implements IPlanProperties.PlanTable
        Get
            IPlanProperties_PlanTable = m_sPlanTable
        End Get
        Set(ByVal Value As String)
            m_sPlanTable = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanType() As String Implements IPlanProperties.PlanType
        Get
            IPlanProperties_PlanType = m_sPlanType
        End Get
        Set(ByVal Value As String)
            m_sPlanType = Value
        End Set
    End Property

    Private Property IPlanProperties_PlanVersion() As Integer Implements IPlanProperties.PlanVersion
        Get
            IPlanProperties_PlanVersion = m_iPlanVersion
        End Get
        Set(ByVal Value As Integer)
            m_iPlanVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored. LoadData ignores it in favour of its feature workspace argument.
    ''' </summary>
    Private Property IPlanProperties_PlanWorkspacePath() As String Implements IPlanProperties.PlanWorkspacePath
        Get
            IPlanProperties_PlanWorkspacePath = m_sPlanWS
        End Get
        Set(ByVal Value As String)
            m_sPlanWS = Value
        End Set
    End Property

    Private Property IPlanProperties_RowSetsXml() As String Implements IPlanProperties.RowSetsXml
        Get
            IPlanProperties_RowSetsXml = m_sRowSetsXml
        End Get
        Set(ByVal Value As String)
            m_sRowSetsXml = Value
        End Set
    End Property

    Private Property IPlanProperties_SAKeyFld() As String Implements IPlanProperties.SAKeyFld
        Get
            IPlanProperties_SAKeyFld = m_sSAKeyFld
        End Get
        Set(ByVal Value As String)
            m_sSAKeyFld = Value
        End Set
    End Property

    Private Property IPlanProperties_SAKeyFldType() As Short Implements IPlanProperties.SAKeyFldType
        Get
            IPlanProperties_SAKeyFldType = m_nSAKeyFldType
        End Get
        Set(ByVal Value As Short)
            m_nSAKeyFldType = Value
        End Set
    End Property

    Private Property IPlanProperties_SGKeyFld() As String Implements IPlanProperties.SGKeyFld
        Get
            IPlanProperties_SGKeyFld = m_sSGKeyFld
        End Get
        Set(ByVal Value As String)
            m_sSGKeyFld = Value
        End Set
    End Property

    Private Property IPlanProperties_SGKeyFldType() As Short Implements IPlanProperties.SGKeyFldType
        Get
            IPlanProperties_SGKeyFldType = m_nSGKeyFldType
        End Get
        Set(ByVal Value As Short)
            m_nSGKeyFldType = Value
        End Set
    End Property

    Private Property IPlanProperties_SGKeyFldWidth() As Integer Implements IPlanProperties.SGKeyFldWidth
        Get
            IPlanProperties_SGKeyFldWidth = m_nSGKeyFldWidth
        End Get
        Set(ByVal Value As Integer)
            m_nSGKeyFldWidth = Value
        End Set
    End Property

    Private Property IPlanProperties_SingleColorXML() As String Implements IPlanProperties.SingleColorXML
        Get
            IPlanProperties_SingleColorXML = m_sSingleColorXML
        End Get
        Set(ByVal Value As String)
            m_sSingleColorXML = Value
        End Set
    End Property

    Private Property IPlanProperties_State() As String Implements IPlanProperties.State
        Get
            IPlanProperties_State = m_sState
        End Get
        Set(ByVal Value As String)
            m_sState = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByAddress() As String Implements IPlanProperties.SubmittedByAddress
        Get
            IPlanProperties_SubmittedByAddress = m_sSubmittedByAddress
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByAddress = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByEmail() As String Implements IPlanProperties.SubmittedByEmail
        Get
            IPlanProperties_SubmittedByEmail = m_sSubmittedByEmail
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByEmail = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByFax() As String Implements IPlanProperties.SubmittedByFax
        Get
            IPlanProperties_SubmittedByFax = m_sSubmittedByFax
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByFax = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByName() As String Implements IPlanProperties.SubmittedByName
        Get
            IPlanProperties_SubmittedByName = m_sSubmittedByName
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByName = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByOrg() As String Implements IPlanProperties.SubmittedByOrg
        Get
            IPlanProperties_SubmittedByOrg = m_sSubmittedByOrg
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByOrg = Value
        End Set
    End Property

    Private Property IPlanProperties_SubmittedByPhone() As String Implements IPlanProperties.SubmittedByPhone
        Get
            IPlanProperties_SubmittedByPhone = m_sSubmittedByPhone
        End Get
        Set(ByVal Value As String)
            m_sSubmittedByPhone = Value
        End Set
    End Property

    Private Property IPlanProperties_SymbologyType() As Integer Implements IPlanProperties.SymbologyType
        Get
            IPlanProperties_SymbologyType = m_nSymType
        End Get
        Set(ByVal Value As Integer)
            m_nSymType = Value
        End Set
    End Property

    Private Property IPlanProperties_TargetFieldName() As String Implements IPlanProperties.TargetFieldName
        Get
            IPlanProperties_TargetFieldName = m_sTargetFldName
        End Get
        Set(ByVal Value As String)
            m_sTargetFldName = Value
        End Set
    End Property

    Private Property IPlanProperties_TotalPop() As Double Implements IPlanProperties.TotalPop
        Get
            IPlanProperties_TotalPop = m_dTotalPop
        End Get
        Set(ByVal Value As Double)
            m_dTotalPop = Value
        End Set
    End Property

    Private Property IPlanProperties_TotalTargetValue() As Double Implements IPlanProperties.TotalTargetValue
        Get
            IPlanProperties_TotalTargetValue = m_nTotalTargetValue
        End Get
        Set(ByVal Value As Double)
            m_nTotalTargetValue = Value
        End Set
    End Property

    Private Property IPlanProperties_UniverseFieldName() As String Implements IPlanProperties.UniverseFieldName
        Get
            IPlanProperties_UniverseFieldName = m_sUnivFldName
        End Get
        Set(ByVal Value As String)
            m_sUnivFldName = Value
        End Set
    End Property

    Private Property IPlanProperties_UserAddress() As String Implements IPlanProperties.UserAddress
        Get
            IPlanProperties_UserAddress = m_sUserAddress
        End Get
        Set(ByVal Value As String)
            m_sUserAddress = Value
        End Set
    End Property

    Private Property IPlanProperties_UserEmail() As String Implements IPlanProperties.UserEmail
        Get
            IPlanProperties_UserEmail = m_sUserEmail
        End Get
        Set(ByVal Value As String)
            m_sUserEmail = Value
        End Set
    End Property

    Private Property IPlanProperties_UserFax() As String Implements IPlanProperties.UserFax
        Get
            IPlanProperties_UserFax = m_sUserFax
        End Get
        Set(ByVal Value As String)
            m_sUserFax = Value
        End Set
    End Property

    Private Property IPlanProperties_UserName() As String Implements IPlanProperties.UserName
        Get
            IPlanProperties_UserName = m_sUserName
        End Get
        Set(ByVal Value As String)
            m_sUserName = Value
        End Set
    End Property

    Private Property IPlanProperties_UserOrg() As String Implements IPlanProperties.UserOrg
        Get
            IPlanProperties_UserOrg = m_sUserOrg
        End Get
        Set(ByVal Value As String)
            m_sUserOrg = Value
        End Set
    End Property

    Private Property IPlanProperties_UserPhone() As String Implements IPlanProperties.UserPhone
        Get
            IPlanProperties_UserPhone = m_sUserPhone
        End Get
        Set(ByVal Value As String)
            m_sUserPhone = Value
        End Set
    End Property

    Private Property IPlanProperties_VarSetsXml() As String Implements IPlanProperties.VarSetsXml
        Get
            IPlanProperties_VarSetsXml = m_sVarSetsXml
        End Get
        Set(ByVal Value As String)
            m_sVarSetsXml = Value
        End Set
    End Property

    Private Property IPlanProperties_Year() As String Implements IPlanProperties.Year
        Get
            IPlanProperties_Year = m_sYear
        End Get
        Set(ByVal Value As String)
            m_sYear = Value
        End Set
    End Property

    ''' <summary>
    ''' Before calling, the caller must set the plan name, census geography name, the three table
    ''' names, the key field, the district caption and NumDistricts. Steps run in order, and each
    ''' failed open jumps to the exit with False. Layers already added to the map stay there, and
    ''' the plan layer stays stored.
    ''' </summary>
    Private Function IPlan_LoadData(ByRef pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace) As Boolean Implements IPlan.LoadData

        Dim sKeyFld As String
        Dim bLoaded As Boolean
        Dim pFL_plan As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFL_geo As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pSTab As ESRI.ArcGIS.Carto.IStandaloneTable
        Dim pStabColl As ESRI.ArcGIS.Carto.IStandaloneTableCollection
        Dim pDispTable As ESRI.ArcGIS.Carto.IDisplayTable
        Dim pFCmem As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pMemTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pRelFact As ESRI.ArcGIS.Geodatabase.IMemoryRelationshipClassFactory
        Dim pRelClass As ESRI.ArcGIS.Geodatabase.IRelationshipClass
        Dim pDisRelClass As ESRI.ArcGIS.Carto.IDisplayRelationshipClass

        ' Stays False on every early exit. Only the final step of a complete load sets it True.
        bLoaded = False
        Try
            ' Read once here, so both sides of the join use the same field name.
            sKeyFld = m_sSGKeyFld

            ' here you should properly set the required fields of pFLst.
            pFL_plan = GetLayer(pFWS, m_sPlanGeogTable)
            If pFL_plan Is Nothing Then
                MsgBox("Plan geography layer is empty.")
                GoTo PROC_EXIT
            Else
                ' The plan layer is named and configured before being added. SetPlanGeography also
                ' rebuilds the districts from it, and any error there is caught inside that Sub,
                ' so the load continues.
                pFL_plan.Name = m_sPlanName
                SetPlanGeography(pFL_plan)
                pMap.AddLayer(pFL_plan)
            End If

            pFL_geo = GetLayer(pFWS, m_sCensusGeogTable)
            ' Reaching this exit leaves the plan layer in the map and in m_pPlanGeography, while
            ' m_pSourceGeography keeps its earlier value.
            If pFL_geo Is Nothing Then MsgBox("Plan feature layer is empty.") : GoTo PROC_EXIT
            pFL_geo.Name = m_sCensusGeogName

            'Here you should properly set the required fields of pFL_geo, such as name.
            SetSourceGeography(pFL_geo) '     ' pass the layer to set source geography in DxMainForm layout
            pMap.AddLayer(pFL_geo)
            ' The census layer was added after the plan layer. Moving the plan layer to index 0
            ' puts it at the top of the drawing order, so it draws above the census layer.
            pMxDoc.FocusMap.MoveLayer(pFL_plan, 0)

            'get plan table for maniputalion
            pSTab = GetStandaloneTable(pFWS, m_sPlanTable)
            If pSTab Is Nothing Then
                MsgBox("Plan Table is empty.")
                GoTo PROC_EXIT
            Else
                'add stand alone table
                pStabColl = pMap
                pStabColl.AddStandaloneTable(pSTab)
            End If
            'Join by plan geography table and the geox fields?
            pDispTable = pFL_geo
            pFCmem = pDispTable.DisplayTable
            pMemTable = pFCmem

            'Add a relationship class between the StandaloneTable and the layer's display table.
            'Use the layer's display table to create a new relationship class between the map table and the layer's display table.
            pRelFact = New MemoryRelationshipClassFactory
            ' Builds an in-memory one-to-many relationship named "DX_Plan". The plan table is the
            ' origin and the census display table is the destination, both keyed on sKeyFld. No
            ' relationship class is written to the workspace.
            pRelClass = pRelFact.Open("DX_Plan", pSTab.Table, sKeyFld, pMemTable, sKeyFld _
                , "Forward", "Backward", esriRelCardinality.esriRelCardinalityOneToMany)

            pDisRelClass = pFL_geo

            'Use the IDisplayRelationshipClass::DisplayRelationshipClass() method to attach the new relationship class to the layer as a join.
            pDisRelClass.DisplayRelationshipClass(pRelClass, esriJoinType.esriLeftInnerJoin)
            ' Reached only after every open, add and join has succeeded.
            bLoaded = True
            pDisRelClass = Nothing
            pRelClass = Nothing
            pRelFact = Nothing
            pMemTable = Nothing
            pFCmem = Nothing
            pDispTable = Nothing
            pSTab = Nothing
            pStabColl = Nothing
            pFL_plan = Nothing
            pFL_geo = Nothing
        Catch ex As Exception
            ' Any exception from the map or join calls lands here. The user is shown the error
            ' number and description, and False is returned.
            MsgBox("Error in Plan::LoadData function. Error Number: " & Err.Number & ". Description: " & Err.Description, MsgBoxStyle.Information, "Load Data")
            bLoaded = False
        End Try
' Both the early-exit jumps and normal completion arrive here, so the single return reports
' whatever bLoaded holds at that point.
PROC_EXIT:
        Return bLoaded
    End Function

    ''' <summary>
    ''' Wraps the named feature class in a new feature layer. On failure it shows a message naming
    ''' the class and returns Nothing, and the caller must check for that.
    ''' </summary>
    Private Function GetLayer(ByRef pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByVal sFCName As String) As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            ' OpenFeatureClass raises when the name is not found in the workspace. The Catch turns
            ' that into a Nothing result instead of an exception.
            pFClass = pFWS.OpenFeatureClass(sFCName)
            pFLayer = New FeatureLayerClass
            pFLayer.FeatureClass = pFClass

            GetLayer = pFLayer
            pFLayer = Nothing
            pFClass = Nothing
        Catch ex As Exception
            MsgBox("Unable to read/open the " & sFCName & " feature class.", MsgBoxStyle.Critical, "Open FeatureClass")
            GetLayer = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Does the same as GetLayer but for a non-spatial table. It returns a standalone table
    ''' wrapper, or Nothing after a message if the table cannot be opened.
    ''' </summary>
    Private Function GetStandaloneTable(ByRef pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByVal sName As String) As ESRI.ArcGIS.Carto.IStandaloneTable
        ' used to get table for Plan Editor for MOSS users

        Dim pGPTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pSTab As ESRI.ArcGIS.Carto.IStandaloneTable

        Try
            pGPTable = pFWS.OpenTable(sName)
            pSTab = New StandaloneTableClass
            pSTab.Table = pGPTable
            GetStandaloneTable = pSTab
            pSTab = Nothing
            pGPTable = Nothing
        Catch ex As Exception
            MsgBox("Could not find Table: " & sName, MsgBoxStyle.Critical, "Error")
            GetStandaloneTable = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores the plan layer and rebuilds the district list from it. Errors are shown in a message
    ''' and are not passed back to LoadData.
    ''' </summary>
    Private Sub SetPlanGeography(ByRef pFL As ESRI.ArcGIS.Carto.IFeatureLayer)
        Try
            ' Execution continues after this message. With a Nothing layer, the next line raises,
            ' the Catch shows a second message, and the stored layer and districts stay unchanged.
            If pFL Is Nothing Then MsgBox("pFL is nothing")
            ' Turns off selection on the plan layer, so map selection tools do not pick its
            ' features.
            pFL.Selectable = False
            m_pPlanGeography = pFL
            ' Runs after the layer is stored, using the caption and NumDistricts that were already
            ' set.
            SetDistricts(pFL)
        Catch ex As Exception
            MsgBox("Error in SetPlanGeography. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Plan Geography")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the census layer after turning off its feature caching. Any failure is shown as a
    ''' message telling the user to remove the layer and retry.
    ''' </summary>
    Private Sub SetSourceGeography(ByRef pFL As ESRI.ArcGIS.Carto.IFeatureLayer)
        Try
            If pFL Is Nothing Then MsgBox("pFL geog is nothing")
            ' With caching off, draws and queries on this layer read from the feature class
            ' instead of from an in-memory copy of its features.
            pFL.Cached = False
            m_pSourceGeography = pFL
        Catch ex As Exception
            MsgBox("An error occurred with the SourceGeography layer." & vbCrLf & _
                 "Please remove the layer and try again.", _
                 MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the district list with entries 0 through NumDistricts. Names come from the first
    ''' plan-layer feature with a matching DIST_ID. When there is no such feature or no layer, the
    ''' name is "Unassigned" for 0 and the prefix plus the number otherwise.
    ''' </summary>
    Private Sub SetDistricts(ByRef pPlanGeographyLayer As ESRI.ArcGIS.Carto.IFeatureLayer)
        ' dimension districts object based on district type
        Dim pDist As IDxDistrict
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter

        Dim sDName As String
        Dim i As Integer
        Try
            ' Clears the list first, so loading again replaces the districts instead of adding to
            ' them.
            m_pDistricts.DeleteAll() 'dimension districts
            ' Technically the initial design for this was to have the users pick the desired district type, but 
            ' as it turns out this is the best solution. (3/23/10)
            Select Case m_sDistCaption
                Case "District" : sDName = "D"
                Case "Ward" : sDName = "W"
                Case "Precinct" : sDName = "P"
                Case "Region" : sDName = "R"
                Case "AD" : sDName = "AD"
                Case "CD" : sDName = "CD"
                Case "ED" : sDName = "ED"
                Case "SD" : sDName = "SD"
                Case Else : sDName = "D"
            End Select

            ' When the layer is Nothing, the loop below names every district from the prefix
            ' alone.
            If Not pPlanGeographyLayer Is Nothing Then
                ' pPlanGeographyLayer will be nothing if creating a plan from scratch
                For i = 0 To m_iNumDistricts
                    pDist = New DxDistrict
                    pDist.DistrictNumber = i
                    pQF = New QueryFilterClass
                    ' set subfields to get
                    pQF.WhereClause = "DIST_ID = " & i
                    pQF.SubFields = "*"
                    ' Runs one search per district, so a plan with N districts makes N + 1 queries
                    ' against the layer.
                    pFC = pPlanGeographyLayer.Search(pQF, False)
                    ' Only the first matching feature is read. Any other features with the same
                    ' DIST_ID do not affect the name.
                    pFeat = pFC.NextFeature
                    If pFeat Is Nothing Then
                        ' District 0 gets the fixed name "Unassigned" only when no feature has
                        ' DIST_ID 0. Otherwise it takes that feature's DIST_NAME.
                        If i = 0 Then
                            pDist.Name = "Unassigned"
                        Else
                            pDist.Name = sDName & i      ' from base layer
                        End If
                    Else
                        ' If the layer has no DIST_NAME field, FindField returns -1 and this Value
                        ' call raises. The Catch then ends the loop with only the districts added
                        ' before that point.
                        pDist.Name = pFeat.Value(pFeat.Fields.FindField("DIST_NAME"))      ' from base layer
                    End If
                    m_pDistricts.AddDistrict(pDist)
                    If Not pFC Is Nothing Then
                        ' Releases the COM cursor at the end of each iteration, so the geodatabase
                        ' cursor is freed right away instead of when the garbage collector runs.
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFC)
                    End If
                    pFC = Nothing
                Next i
            Else ' Do NOT populate dist names here, instead, we will let user do that through the GUI.
                ' The same numbering as above, but without any queries: district 0 is "Unassigned"
                ' and district i is the prefix followed by i. For example, "CD" with 2 districts
                ' gives Unassigned, CD1 and CD2.
                For i = 0 To m_iNumDistricts
                    pDist = New DxDistrict
                    pDist.DistrictNumber = i
                    If i = 0 Then
                        pDist.Name = "Unassigned"
                    Else
                        pDist.Name = sDName & i      ' from base layer
                    End If
                    m_pDistricts.AddDistrict(pDist)
                Next i
            End If
            ' set this for now, but user should be able to choose the proper label
            m_pDistricts.DistrictIDField = 2 ' enDistrictFields.enDFID
            m_pDistricts.DistrictNameField = 3 ' enDistrictFields.enDFName
            If Not pFC Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFC)
            End If
            pFC = Nothing
            pFeat = Nothing
            pQF = Nothing
            pDist = Nothing
        Catch ex As Exception
            MsgBox("Error in SetDistricts. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Set Districts")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new collection and adds each district from index 0 to DistrictCount - 1 in order.
    ''' An empty source gives an empty result.
    ''' </summary>
    Private Function CopyDistricts() As IDxDistricts
        Dim pDists As IDxDistricts
        Dim i As Integer

        pDists = New DxDistricts
        For i = 0 To m_pDistricts.DistrictCount - 1
            ' Passes each district from the current collection to AddDistrict on the new
            ' collection. Copy relies on this to give the new plan its own collection object.
            pDists.AddDistrict(m_pDistricts(i))
        Next i
        Return pDists
    End Function

End Class
