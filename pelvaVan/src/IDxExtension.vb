' Contract for the extension object that holds the plan, its workspaces, the PGDBFile path,
' privileges, statistics and form settings, and that validates and completes the plan;
' GetPlanProperties casts the found extension to this interface.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports elneVo

Public Interface IDxExtension

    ' Properties '
    Property IsValid() As Boolean

    ' Methods '
    Sub CompletePlan()
    Sub ValidatePlan()

    Property Plan() As esriDistGenPlan.IPlan
    Property Workspace() As IWorkspace
    Property PGDBFile() As String
    Property PlanWorkspace() As PlanWorkspace
    ReadOnly Property OverviewFrame() As IMap
    ReadOnly Property DxPrivileges() As DxPrivileges
    Property PlanStatistics() As PlanStatistics
    Property SAFormProperties() As esriDistGenPlan._ISAFormProperties
    Property SGFormProperties() As esriDistGenPlan._ISGFormProperties

End Interface
