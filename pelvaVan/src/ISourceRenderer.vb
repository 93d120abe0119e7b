' Produces feature renderers for a table field: a default one, a thematic one with a normalization
' field, and a majority-population one, plus UpdateRenderer, which takes a table and a renderer.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Public Interface ISourceRenderer
    Sub UpdateRenderer(ByRef pTable As ITable, ByRef pRenderer As IFeatureRenderer)
    Function SetDefaultRenderer(ByVal sField As String) As IFeatureRenderer
    Function GetThematicRenderer(ByRef pTable As ITable, ByVal sField As String, ByVal sNormalize As String) As IFeatureRenderer
    Function GetMajorityPopRenderer(ByRef pTable As ITable, ByVal sField As String) As IFeatureRenderer
End Interface
