''' <summary>
''' Plan values for statistics work: the table, ID, name and district caption, the workspace path,
''' the current district's number and name, the SG key field's name, type and width, and the
''' universe and target field names.
''' </summary>
Public Interface IStatsPlanProperties


    ' Properites '
    Property PlanTable() As String
    Property PlanID() As Integer
    Property PlanName() As String
    Property DistrictCaption() As String
    Property PlanWorkspacePath() As String
    Property CurrentDistrictNumber() As Integer
    Property CurrentDistrictName() As String
    Property SGKeyFld() As String
    Property SGKeyFldType() As Short
    Property SGKeyFldWidth() As Integer
    Property UniverseFieldName() As String
    Property TargetFieldName() As String
End Interface
