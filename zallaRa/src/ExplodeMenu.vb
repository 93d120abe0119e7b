' Defines the "Explode All" menu, whose three entries are the tract, block group and block explode
' commands in that order, each named by the ProgId on its class.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

<ProgId("ExplodeMenu_NET.ExplodeMenu")> _
Public Class ExplodeMenu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef

    Private ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption


        Get
            IMenuDef_Caption = "Explode All"
        End Get
    End Property


    ''' <summary>
    ''' This count must equal the number of cases in GetItemInfo, because the framework asks for
    ''' positions 0 through ItemCount - 1.
    ''' </summary>
    Private ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount

        Get
            IMenuDef_ItemCount = 3

        End Get
    End Property


    Private ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name

        Get
            IMenuDef_Name = "ExplodeMenu"

        End Get
    End Property


    ''' <summary>
    ''' A pos outside 0 to 2 matches no case and leaves itemDef untouched. Each ID must match a
    ''' command's ProgId attribute exactly, and Group False means no group separator is started
    ''' before the item.
    ''' </summary>
    Private Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.Group = False
                itemDef.ID = "ExplodeTract_NET.ExplodeTract"
            Case 1
                itemDef.Group = False
                itemDef.ID = "ExplodeBlockGroup_NET.ExplodeBlockGroup"
            Case 2
                itemDef.Group = False
                itemDef.ID = "ExplodeBlock_NET.ExplodeBlock"

        End Select
    End Sub

End Class
