' Contract for plan file work: Save and SaveAs to a path, exporting a map as JPEG, WriteMXL and
' ReadXML for an IDxExtension, saving edits, and setting or restoring the registry.
Imports elneVo
Imports esriDistGenPlan

Public Interface IFileOperations

    ' Methods '
    Sub SaveAs(ByVal sOldPath As String, ByVal sNewPath As String, ByVal sNewFilename As String)

    Sub ExportOV2JPEG(ByRef pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByRef pMap As ESRI.ArcGIS.Carto.IMap)

    Sub Save(ByRef pDxExtension As IDxExtension, ByVal sPath As String)


    Sub WriteMXL(ByRef pDxExtension As IDxExtension)
    Function ReadXML(ByRef pDxExtension As IDxExtension, ByVal sPath As String) As Boolean
    Sub SaveEdits(ByRef pDxExtension As IDxExtension)
    Sub RestoreRegistry()
    Sub SetRegistry()

End Interface
