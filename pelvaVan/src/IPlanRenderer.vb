' Contract for drawing a plan: symbology and fill codes, a category, legend creation, Update, and
' a write-only label switch.
Imports esriDistGenPlan

Public Interface IPlanRenderer

    ' Properties '
    Property SymbologyType() As Integer
    Property FillType() As Integer
    Property Category() As String
    ' Methods '
    Sub CreateLegend()
    Sub Update()
    Property Plan() As IPlan
    WriteOnly Property DisplayLabels() As Boolean

End Interface
