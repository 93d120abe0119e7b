' Holds a single shared chart form. GetInstance creates it on first call and reuses it, and
' DockWinChart takes both its window handle and chart control from it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI

Friend Class frmChart

#Region "Class Members"
  Private Shared m_instance As frmChart
#End Region

  Public Shared Function GetInstance() As frmChart
    m_instance = If(m_instance, New frmChart())
    Return m_instance
  End Function

  Private Sub frmChart_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

  End Sub

  Private Sub frmChart_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

  End Sub
End Class
