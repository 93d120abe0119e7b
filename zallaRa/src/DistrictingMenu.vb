' Defines the top-level Districting menu. ArcMap reads ItemCount and then calls GetItemInfo for
' each position below it. Each position names a command or submenu by the GUID of its class, so a
' class keeps its place even if its GUID changes. Adding an item needs both a new Case and a
' larger ItemCount. The Group flags decide where separator lines fall.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports pelvaVan
Imports ESRI.ArcGIS.Framework

<ProgId("DistrictingMenu_NET.DistrictingMenu"), Guid("8268555C-6D84-4131-B206-F508DD0C0ECC")> _
Public Class DistrictingMenu
    Implements IMenuDef, IRootLevelMenu
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Districting"
        End Get
    End Property

    Private ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of Case labels in GetItemInfo (0 to 13). A larger count leaves
            ' positions with no ID set, and a smaller one drops the last items.
            Return 14
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "Generic Districting Menu"
        End Get
    End Property

    ''' <summary>
    ''' ToString("b") formats each GUID as hyphenated hex digits wrapped in braces, the class-ID
    ''' form the framework resolves.
    ''' </summary>
    Private Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' Group = True starts a new group, drawing a separator above that item. Positions 1, 4, 6,
        ' 7, 8, 11 and 13 each begin a group.
        Select Case pos
            Case 0 ' Administrative Boundaries
                itemDef.Group = False
                itemDef.ID = GetType(DistrictAdminMenu).GUID.ToString("b")
            Case 1 ' Start Editing
                itemDef.Group = True
                itemDef.ID = GetType(StartEditing).GUID.ToString("b")
            Case 2 ' Save Edits
                itemDef.Group = False
                itemDef.ID = GetType(SaveEdits).GUID.ToString("b")
            Case 3 ' Stop Editing
                itemDef.Group = False
                itemDef.ID = GetType(StopEditing).GUID.ToString("b")
            Case 4 ' Plan Geography
                itemDef.Group = True ' new group
                itemDef.ID = GetType(PlanGeographyMenu).GUID.ToString("b")
            Case 5 ' Plan Properties
                itemDef.Group = False
                itemDef.ID = GetType(PlanProperties).GUID.ToString("b")
            Case 6 ' Symbology
                itemDef.Group = True ' new group
                itemDef.ID = GetType(SymbologyPlan).GUID.ToString("b")
            Case 7 ' Plan Reports
                itemDef.Group = True ' new group
                itemDef.ID = GetType(cmdReport).GUID.ToString("b")
            Case 8 ' Export to HTML
                itemDef.Group = True
                itemDef.ID = GetType(Export).GUID.ToString("b")
            Case 9 ' Import from DBF
                itemDef.Group = False
                itemDef.ID = GetType(Import).GUID.ToString("b")
            Case 10 ' Share Plan Package
                itemDef.Group = False
                itemDef.ID = GetType(SharePlanPackage).GUID.ToString("b")
            Case 11 ' Charts
                itemDef.Group = True
                ' Charts and Statistics are classes from the esriDistGenDW assembly, referenced by
                ' type, so that assembly must be available when building.
                itemDef.ID = GetType(esriDistGenDW.cmdChart).GUID.ToString("b")
            Case 12 ' Statistics
                itemDef.Group = False
                itemDef.ID = GetType(esriDistGenDW.cmdStatistics).GUID.ToString("b")
            Case 13 ' Set plan options
                itemDef.Group = True
                itemDef.ID = GetType(DistrictOptions).GUID.ToString("b")
        End Select
    End Sub

End Class
