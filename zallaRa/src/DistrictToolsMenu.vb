' Defines a one-entry ArcMap menu whose single item is the layout command. The host reads
' ItemCount and then calls GetItemInfo for each position, which fills in the item definition by
' ProgID.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

<ProgId("DistrictToolsMenu_NET.DistrictToolsMenu")> _
<Guid("2610BAE2-18F6-4c05-8299-BF0C490EC245")> _
Public Class DistrictToolsMenu
    Implements IMenuDef

    Public Sub New()
        MyBase.New()
    End Sub

    ReadOnly Property IMenuDef_Caption() As String Implements IMenuDef.Caption
        Get
            IMenuDef_Caption = "Report and Layout Tools"
        End Get
    End Property


    ReadOnly Property IMenuDef_ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' Must match the cases in GetItemInfo, where position 0 is the only one handled.
            IMenuDef_ItemCount = 1

        End Get
    End Property



    ReadOnly Property IMenuDef_Name() As String Implements IMenuDef.Name
        Get
            IMenuDef_Name = "Generic PlanTools"

        End Get
    End Property


    Private Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                'map layout
                itemDef.Group = False
                ' The host resolves this ProgID to the command; Group False means no separator is
                ' drawn before the item.
                itemDef.ID = "cmdLayout_NET.cmdLayout"
        End Select
    End Sub

End Class
