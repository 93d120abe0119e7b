' Declares two property contracts that carry the same core settings: a plan workspace and its
' path, UnivFld and OptFld field names with integer sums, a source dataset name, path, workspace
' and property set, a description and an SDE flag. The SA contract adds a table. The SG contract
' adds a feature class and a single-source flag. SAFormProperties and SGFormProperties implement
' them by storing and returning each value.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Public Interface _ISAFormProperties
    Property PlanWSPath() As String
    Property PlanWorkspace() As IWorkspace
    Property UnivFld() As String
    Property OptFld() As String
    Property SANameID() As Integer
    ''' <summary>
    ''' Both sums are Integer, so a total outside Integer range cannot be held by either contract.
    ''' </summary>
    Property nSumUnivFldVal() As Integer
    Property nSumOptFldVal() As Integer
    Property SourceDataSetName() As String
    Property SourceDataSetPath() As String
    Property SDEData() As Boolean
    Property SourceWorkspace() As IWorkspace
    Property Description() As String
    Property SAName() As String
    Property SAKeyFld() As String
    Property SASourceType() As String
    Property SATable() As ITable
    Property SWPropertySet() As IPropertySet
End Interface

Public Interface _ISGFormProperties
    Property PlanWSPath() As String
    Property SGFeatureClass() As IFeatureClass
    Property PlanWorkspace() As IWorkspace
    Property SingleSource() As Boolean
    Property UnivFld() As String
    Property OptFld() As String
    Property SGNameID() As Integer
    Property nSumUnivFldVal() As Integer
    Property nSumOptFldVal() As Integer
    Property SourceDataSetName() As String
    Property SourceDataSetPath() As String
    Property SDEData() As Boolean
    Property SourceWorkspace() As IWorkspace
    Property Description() As String
    Property SGName() As String
    Property SGKeyFld() As String
    Property SGSourceType() As String
    Property SWPropertySet() As IPropertySet
End Interface
