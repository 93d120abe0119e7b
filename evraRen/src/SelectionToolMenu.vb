Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Selection tools menu that the Districting toolbar names by its ProgId.
''' </summary>
<ProgId("evraRenM.SelectionToolMenu"), Guid("20C873CD-D47D-4E79-B364-14D322A2CB63")> _
Public Class SelectionToolMenu
    Implements IMenuDef
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Selection Tools"
        End Get
    End Property

    Private ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This must equal the number of cases in GetItemInfo (0 to 4).
            Return 5
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "Generic Selection Tool Menu"
        End Get
    End Property

    Private Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0 ' Default Selection
                itemDef.Group = False
                itemDef.ID = GetType(SelectDefault).GUID.ToString("b")
            Case 1 ' Circle Selection
                itemDef.Group = False
                itemDef.ID = GetType(SelectCircle).GUID.ToString("b")
            Case 2 ' Line Selection
                itemDef.Group = False
                itemDef.ID = GetType(SelectLine).GUID.ToString("b")
            Case 3 ' Polygon Selection
                itemDef.Group = False
                itemDef.ID = GetType(SelectPolygon).GUID.ToString("b")
            Case 4 ' Select by Location, named by its ProgId
                itemDef.Group = True
                itemDef.ID = "SelectLocation_NET.SelectLocation"
        End Select
    End Sub

End Class
