' Contract for a plan's districts, source and plan geography layers and current district, with
' Copy and a Boolean LoadData over a map document, map and feature workspace.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI

Public Interface IPlan
    ReadOnly Property Districts() As IDxDistricts
    Property SourceGeography() As IFeatureLayer
    Property PlanGeography() As IFeatureLayer
    Property CurrentDistrictNumber() As Integer
    Function Copy() As IPlan
    Function LoadData(ByRef pMxDoc As IMxDocument, ByRef pMap As IMap, ByRef pFWS As IFeatureWorkspace) As Boolean
End Interface
