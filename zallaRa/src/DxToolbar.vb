' Defines the twelve-item "Districting" toolbar and registers it as a COM component so ArcMap can
' list it among its command bars. The framework reads ItemCount, then calls GetItemInfo once for
' each position from 0 to 11. Each call fills the supplied item definition with either a class
' GUID or a ProgID string. The Group flag on each item decides where separators fall.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

<ProgId("DxToolbar_NET.DxToolbar"), _
 Guid("9E0C5EAA-1E5A-4ca8-A797-785585B7668F")> _
Public Class DxToolbar
    Implements IToolBarDef

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM; adding the class to the MxCommandBars category
    ''' is what makes the toolbar appear among ArcMap's toolbars.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)

        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)

        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

    End Sub

    ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = "Districting"
        End Get
    End Property

    ''' <summary>
    ''' Most positions pass a class GUID formatted with "b", which gives the braced form such as
    ''' {9E0C5EAA-...}; positions 2 and 4 pass ProgID strings instead. A position with no matching
    ''' Case leaves itemDef untouched.
    ''' </summary>
    Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0

                itemDef.Group = False
                itemDef.ID = GetType(DistrictingMenu).GUID.ToString("b")

            Case 1

                ' Group = True puts a separator before this item, so the toolbar splits into runs
                ' at positions 1, 2, 8 and 10.
                itemDef.Group = True
                itemDef.ID = GetType(DistrictComboBox).GUID.ToString("b")

            Case 2

                itemDef.Group = True
                itemDef.ID = "evraRenM.SelectionToolMenu"

            Case 3

                itemDef.Group = False
                itemDef.ID = GetType(LockPlanGeography).GUID.ToString("b")

            Case 4

                itemDef.Group = False
                itemDef.ID = "esriArcMapUI.ZoomToSelectedCommand"

            Case 5

                itemDef.Group = False
                itemDef.ID = GetType(DistZoomUnassign).GUID.ToString("b")

            Case 6

                itemDef.Group = False
                itemDef.ID = GetType(Undo).GUID.ToString("b")

            Case 7

                itemDef.Group = False
                itemDef.ID = GetType(Redo).GUID.ToString("b")

            Case 8

                itemDef.Group = True
                itemDef.ID = GetType(cmdReport).GUID.ToString("b")

            Case 9

                itemDef.Group = False
                itemDef.ID = GetType(cmdLayout).GUID.ToString("b")

            Case 10

                itemDef.Group = True
                itemDef.ID = GetType(esriDistGenDW.cmdChart).GUID.ToString("b")

            Case 11

                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenDW.cmdStatistics).GUID.ToString("b")

        End Select
    End Sub

    ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' Must equal the highest Case in GetItemInfo plus one; raising it without adding a
            ' Case yields an empty slot.
            IToolBarDef_ItemCount = 12
        End Get
    End Property

    ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Generic Districting Extension"
        End Get
    End Property

End Class
