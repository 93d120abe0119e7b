' Defines the Districting Admin menu: seven commands from esriDistGenPF in a fixed order. Shared
' registration hooks add the class to the ArcMap command bar category when the assembly is
' registered for COM and remove it when the assembly is unregistered.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

<System.Runtime.InteropServices.ProgId("DistrictAdminMenu_NET.DistrictAdminMenu")> _
<System.Runtime.InteropServices.Guid("2CE5AC5D-EF8E-4248-B069-8CB662B25854")> _
Public Class DistrictAdminMenu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef

    ''' <summary>
    ''' Runs during COM registration; Unreg reverses it during unregistration.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

    Private ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Districting Admin"
        End Get
    End Property

    Private ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of positions GetItemInfo handles, 0 through 6.
            IMenuDef_ItemCount = 7
        End Get
    End Property

    Private ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "Generic DxAdmin"
        End Get
    End Property

    Private Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        ' Each item is identified by its command class GUID in braced form. Group True starts a
        ' new group, so items 1, 2 and 5 each begin a group. A position outside 0 to 6 leaves
        ' itemDef unchanged.
        Select Case pos
            Case 0
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenPF.OpenPlan).GUID.ToString("b")
            Case 1
                itemDef.Group = True
                itemDef.ID = GetType(esriDistGenPF.CCreateNewPlan).GUID.ToString("b")
            Case 2
                itemDef.Group = True
                itemDef.ID = GetType(esriDistGenPF.CreateDXWorkspace).GUID.ToString("b")
            Case 3
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenPF.AddSG).GUID.ToString("b")
            Case 4
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenPF.AddSA).GUID.ToString("b")
            Case 5
                itemDef.Group = True
                itemDef.ID = GetType(esriDistGenPF.RemoveSG).GUID.ToString("b")
            Case 6
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenPF.RemoveSA).GUID.ToString("b")
        End Select

    End Sub
End Class
