' Contract for one district: its number, name, integer color and geometry.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geometry

Public Interface IDxDistrict
    Property Color() As Integer
    Property DistrictNumber() As Integer
    Property Name() As String
    Property Shape() As IGeometry
End Interface
