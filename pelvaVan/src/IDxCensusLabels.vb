''' <summary>
''' Label settings: whether to show labels or field names, a layer name, and lists of available and
''' selected fields.
''' </summary>
Public Interface IDxCensusLabels
    ' Properties '
    Property DisplayLabels() As Boolean
    Property DisplayFieldNames() As Boolean
    Property LayerName() As String
    Property AvailableFields() As System.Collections.ArrayList
    Property SelectedFields() As System.Collections.ArrayList

End Interface
