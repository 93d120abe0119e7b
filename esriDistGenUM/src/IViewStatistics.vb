' Declares a contract for applying districting statistics within an ArcGIS application.
Imports ESRI.ArcGIS.Framework
Public Interface IViewStatistics
    Sub ApplyStatistics(ByRef pApp As IApplication)
End Interface
