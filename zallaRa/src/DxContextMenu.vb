' Defines a three-item ArcMap shortcut menu and registers it in the ArcMap command-bars component
' category during COM registration. ArcMap reads the caption, name and item count, then calls
' GetItemInfo once for each position from 0 to ItemCount - 1 to find the command that fills that
' slot.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports pelvaVan

<Guid("8C8E2E86-F43A-4ea5-8B42-AE0E53B91C6E")> _
<ProgId("DxContextMenu_NET.DxContextMenu")> _
Public Class DxContextMenu
    Implements IMenuDef
    Implements IShortcutMenu

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region
#Region "IMenuDef Implementations"
    Private ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = "Generic Districting Context Menu"
        End Get
    End Property
    Private ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This count must equal the number of Case branches in GetItemInfo, because a position
            ' without a branch leaves its itemDef unset.
            IMenuDef_ItemCount = 3
        End Get
    End Property
    Private ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "Generic Context Menu"
        End Get
    End Property
    Private Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        Select Case pos
            Case 0
                itemDef.Group = False
                ' Each item is identified by its command class GUID in braced "b" format. Setting
                ' Group = True on position 1 starts a new group, so a separator is drawn above
                ' that item.
                itemDef.ID = GetType(evraRen.SelectAttribute).GUID.ToString("b")
            Case 1
                itemDef.Group = True
                itemDef.ID = GetType(esriDistGenUM.PreviewStatistics).GUID.ToString("b")
            Case 2
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenUM.Assign).GUID.ToString("b")
        End Select
    End Sub
#End Region
End Class
