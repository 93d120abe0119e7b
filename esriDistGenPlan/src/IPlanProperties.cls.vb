' Contract for the full record of a plan, made only of paired get and set properties with no
' methods. It groups identity and versioning (ID, name, series, version, group), totals and
' IdealPop, the census geography and attribute sources with their table names, creator and
' submitter contact details, and the names of the plan, geography and statistics tables. It also
' holds key field names with Short type codes, stored query strings, and display settings kept as
' integers and XML strings.
Option Strict Off
Option Explicit On

Public Interface IPlanProperties
    Property PlanID() As Integer
    Property PlanName() As String
    Property Year() As String
    Property State() As String
    Property NumDistricts() As Integer
    Property DistrictCaption() As String
    Property PlanType() As String
    ''' <summary>
    ''' TotalPop, TotalTargetValue and IdealPop are Double, so fractional values are kept even
    ''' though NumDistricts is an Integer.
    ''' </summary>
    Property TotalPop() As Double
    Property TotalTargetValue() As Double
    Property IdealPop() As Double
    Property CensusGeogID() As Integer
    Property CensusGeogName() As String
    Property CensusGeogType() As Short
    Property CensusAttrID() As Integer
    Property CensusAttrName() As String
    Property UniverseFieldName() As String
    Property TargetFieldName() As String
    Property DateCreated() As Date
    Property UserName() As String
    Property UserOrg() As String
    Property UserAddress() As String
    Property UserPhone() As String
    Property UserEmail() As String
    Property UserFax() As String
    Property IsArchived() As Boolean
    Property Comments() As String
    Property History() As String
    Property PlanDescription() As String
    Property DateSubmitted() As Date
    Property Analysis() As String
    Property CensusGeogTable() As String
    Property CensusGeogDesc() As String
    Property CensusAttrTable() As String
    Property CensusAttrDesc() As String
    Property PlanTable() As String
    Property PlanGeogTable() As String
    Property PlanStatsTable() As String
    Property CurrentDistrictNumber() As Integer
    Property CurrentDistrictName() As String
    ''' <summary>
    ''' Districts is writable here, while IPlan exposes its Districts as read-only.
    ''' </summary>
    Property Districts() As IDxDistricts
    Property PlanSeries() As Integer
    Property PlanVersion() As Integer
    Property PlanGroupID() As Integer
    Property PlanGroupName() As String
    Property PlanGroupType() As String
    Property PlanGroupDesc() As String
    Property PlanGeogType() As String
    Property MaxLevel() As Integer
    Property CreatedByName() As String
    Property CreatedByOrg() As String
    Property SubmittedByName() As String
    Property SubmittedByOrg() As String
    Property SubmittedByAddress() As String
    Property SubmittedByPhone() As String
    Property SubmittedByEmail() As String
    Property SubmittedByFax() As String
    ''' <summary>
    ''' Variable and row sets are carried as XML text rather than as objects.
    ''' </summary>
    Property VarSetsXml() As String
    Property RowSetsXml() As String
    Property PlanWorkspacePath() As String
    Property SGKeyFld() As String
    Property SGKeyFldType() As Short
    Property SGKeyFldWidth() As Integer
    Property SAKeyFld() As String
    Property SAKeyFldType() As Short
    Property DXStatsCurrQuery() As String
    Property DXStatsASGNQuery() As String
    Property DXStatsPRPSLQuery() As String
    Property DistrictsUpdated() As Boolean
    Property SymbologyType() As Integer
    Property FillType() As Integer
    Property ColorsXML() As String
    Property SingleColorXML() As String
End Interface
