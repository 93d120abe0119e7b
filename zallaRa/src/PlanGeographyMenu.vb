' Defines the Plan Geography submenu, which the Districting menu places at position 4. The
' framework reads ItemCount and then asks GetItemInfo for each position. The first four items are
' named by class GUID and the five explode items by ProgID string.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("PlanGeographyMenu_NET.PlanGeographyMenu"), Guid("C5C1F66A-EC6B-4f7c-B017-867199A5B647")> _
Public Class PlanGeographyMenu
    Implements IMenuDef
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Plan Geography"
        End Get
    End Property

    Private ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This must equal the number of cases in GetItemInfo (0 to 8).
            Return 9
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "PlanGeography"
        End Get
    End Property

    Private Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0 ' Preview Statistics
                itemDef.Group = False
                ' PreviewStatistics and Assign come from the esriDistGenUM assembly and are
                ' referenced by type.
                itemDef.ID = GetType(esriDistGenUM.PreviewStatistics).GUID.ToString("b")
            Case 1 ' Assign Plan Geography to Shapes
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenUM.Assign).GUID.ToString("b")
            ' The separator above Repair starts the second group; a third group starts at the
            ' first Explode item.
            Case 2 ' Repair Boundary Items
                'groups border
                itemDef.Group = True
                itemDef.ID = GetType(RepairPlanGeography).GUID.ToString("b")
            Case 3 ' Create Shapefile
                itemDef.Group = False
                itemDef.ID = GetType(CreateShapefile).GUID.ToString("b")
            Case 4 ' Explode tool, Explode Selection, Explode All, UnExplode Selection tool, UnExplode
                itemDef.Group = True
                ' IItemDef.ID accepts a ProgID as well as a GUID. These strings must match the
                ' ProgId attributes of the explode classes exactly for the framework to resolve
                ' them.
                itemDef.ID = "Explode_NET.Explode"
            Case 5
                itemDef.Group = False
                itemDef.ID = "ExplodeSelection_NET.ExplodeSelection"
            Case 6
                itemDef.Group = False
                itemDef.ID = "ExplodeMenu_NET.ExplodeMenu"
            Case 7
                itemDef.Group = False
                itemDef.ID = "UnExplodeSelection_NET.UnExplodeSelection"
            Case 8
                itemDef.Group = False
                itemDef.ID = "UnExplode_NET.UnExplode"

        End Select
    End Sub

End Class
