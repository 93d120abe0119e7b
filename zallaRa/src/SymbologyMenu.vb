' Declares a one-item "Symbology" submenu whose single entry is the SymbologyPlan command,
' referenced by its ProgID.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<ProgId("SymbologyMenu_NET.SymbologyMenu")> _
Public Class SymbologyMenu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef

    Public Sub New()
        MyBase.New()


    End Sub

    ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = "Symbology"
        End Get
    End Property

    Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            ' The ID must match the ProgId attribute on SymbologyPlan exactly; a mismatch leaves
            ' the menu slot unresolved.
            Case 0

                itemDef.Group = False
                itemDef.ID = "SymbologyPlan_NET.SymbologyPlan"
        End Select
    End Sub

    ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must stay equal to the number of Case branches in GetItemInfo.
            IMenuDef_ItemCount = 1
        End Get
    End Property

    ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "Symbology Submenu"
        End Get
    End Property


End Class
