''' <summary>
''' Plan display and workflow settings; GetPlanProperties returns the extension object through this
''' interface.
''' </summary>
Public Interface IDxProperties

    ' Properites '
    Property AutoAssign() As Boolean
    Property AutoPreview() As Boolean
    Property DistrictLabels() As Boolean
    Property Selection() As Boolean
    Property StatsUpdated() As Boolean
    Property SymbologyType() As Integer
    Property FillType() As Integer
    Property UseWizard() As Boolean

End Interface
