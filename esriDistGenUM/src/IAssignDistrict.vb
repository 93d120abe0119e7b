' Declares a contract for assigning a given district number within an ArcGIS application.
Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Public Interface IAssignDistrict
    Sub Assign(ByRef pApp As IApplication, iDistrictNumber As Integer)
End Interface
