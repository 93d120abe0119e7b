' Registers a dockable window for ArcMap whose caption and name are both "Statistics" and whose
' content is supplied by a pelvaVan.PlanStatistics object. Each time the framework reads
' ChildHWND, a new PlanStatistics is created and its hwnd is handed back as the child window.
' OnCreate and OnDestroy keep no state. GetBrowserWindow walks the direct children of a given
' window handle and returns the first one whose class name is "Shell Embedding", or 0 when none
' matches.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports Microsoft.VisualBasic.Compatibility.VB6

<Guid("1FDE750E-AEED-4e62-9707-CAFA34C5B44A"), ProgId("DockWinStatistics_NET.DockWinStatistics")> _
Public Class DockWinStatistics
  Implements IDockableWindowDef

#Region "Component Category Registration"
  ''' <summary>
  ''' At COM registration the class is added to the ArcMap dockable-window component category, so
  ''' ArcMap can find it; Unreg removes it again.
  ''' </summary>
  <ComRegisterFunction()> _
  Public Shared Sub Reg(ByVal regKey As String)
    MxDockableWindows.Register(regKey)
  End Sub

  <ComUnregisterFunction()> _
  Public Shared Sub Unreg(ByVal regKey As String)
    MxDockableWindows.Unregister(regKey)
  End Sub

#End Region

#Region "GetBrowserWindow Function"
  ' Function to find HWND of browser created by Shell Embedding
  Public Function GetBrowserWindow(ByRef hwndBrowserContainer As Integer) As Integer

    Dim result As Integer
    Dim hwnd As Integer
    Dim tmp As Integer
    ' Buffer that GetClassName fills; the class name ends at the first Chr(0), which is why the
    ' comparison below cuts the text there.
    Dim clsname As FixedLengthString
    clsname = New FixedLengthString(256)

    MsgBox(hwndBrowserContainer)
    '' Child Window
    '' System DefView
    '' Internet Explorer_Server

    hwnd = GetWindow(hwndBrowserContainer, GW_CHILD)

    ' The loop stops at the first match, because result becomes nonzero, or when the sibling chain
    ' ends and hwnd is 0.
    While (result = 0 And hwnd <> 0)
      tmp = GetClassName(hwnd, clsname.Value, 256)

      If hwnd <> 0 Then
        tmp = GetClassName(hwnd, clsname.Value, 256)
        'Check for Shell Embedding window class
        If Left(clsname.Value, InStr(clsname.Value, Chr(0)) - 1) = "Shell Embedding" Then
          result = hwnd
        End If
      End If
      ' Moves to the next sibling at the same level, so only direct children of
      ' hwndBrowserContainer are checked, not their descendants.
      hwnd = GetWindow(hwnd, GW_HWNDNEXT)
    End While

    GetBrowserWindow = result
  End Function

#End Region

  Private Sub Class_Terminate_Renamed()

  End Sub

#Region "Inherited Properties"
  Private ReadOnly Property IDockableWindowDef_Caption() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Caption
    Get
      IDockableWindowDef_Caption = "Statistics"
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_ChildHWND() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowDef.ChildHWND
    Get
      ' A fresh PlanStatistics is built on every read and released afterwards; only its hwnd is
      ' kept. If the object were Nothing, the property would return 0.
      Dim pPlanStatistics As New pelvaVan.PlanStatistics
      If pPlanStatistics Is Nothing = False Then
        '' Force the UI to do something, which will force the
        '' statistic table to initialize.
        IDockableWindowDef_ChildHWND = pPlanStatistics.hwnd
      End If
      pPlanStatistics = Nothing
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_Name() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Name
    Get
      IDockableWindowDef_Name = "Statistics"
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_UserData() As Object Implements ESRI.ArcGIS.Framework.IDockableWindowDef.UserData
    Get
      IDockableWindowDef_UserData = Nothing
    End Get
  End Property

  Private Sub IDockableWindowDef_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnCreate

  End Sub

  Private Sub IDockableWindowDef_OnDestroy() Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnDestroy

  End Sub

#End Region

End Class
