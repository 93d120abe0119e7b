' Provides an ArcMap command that opens the locator dialog. OnCreate keeps the application hook
' and builds a single frmLocatorTool, and each click shows that same form modally. Whether the
' command is enabled is decided on every query by looking up the plan extension again.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<Runtime.InteropServices.ProgId("Locate_NET.Locate")> Public Class Locate
	Implements ESRI.ArcGIS.SystemUI.ICommand

	Private m_pApp As IApplication
	''' <summary>
	''' Created once in OnCreate, so OnClick depends on OnCreate having run first.
	''' </summary>
	Private m_frmNew As frmLocatorTool

	Public Sub New()
		MyBase.New()
	End Sub

	Private Sub Class_Terminate_Renamed()
		'UPGRADE_NOTE: Object m_frmNew may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		m_frmNew = Nothing
		'UPGRADE_NOTE: Object m_pApp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		m_pApp = Nothing
	End Sub

	ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
		Get
			
		End Get
	End Property

	ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
		Get
			ICommand_Caption = "Locator Tool..."
		End Get
	End Property

	ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
		Get
			ICommand_Category = "Districting Tools"
		End Get
	End Property

	ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
		Get
			
		End Get
	End Property

	ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
		Get
			
			Dim pEditor As pelvaVan.IDxExtension
			
			' The lookup runs on every query, so the command turns on as soon as a valid extension
			' appears. Only IsValid is checked here, not the extension state or edit mode.
			pEditor = zallaRa.UtilityFunctions.GetPlanProperties(m_pApp)
			' Starts as False, so a missing extension or a failed IsValid check leaves the command
			' disabled.
			ICommand_Enabled = False
			If Not pEditor Is Nothing Then
				If pEditor.IsValid = True Then
					ICommand_Enabled = True
				End If
			End If
			
			'UPGRADE_NOTE: Object pEditor may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			pEditor = Nothing
			
			
		End Get
	End Property

	ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
		Get
			' Topic number within the help file named by g_sHelpFile.
			ICommand_HelpContextID = 1023
		End Get
	End Property

	ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
		Get
			ICommand_HelpFile = g_sHelpFile
		End Get
	End Property

	ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
		Get
			ICommand_Message = "Locator tool."
		End Get
	End Property

	ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
		Get
			ICommand_Name = "Locator tool"
		End Get
	End Property

	ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
		Get
			ICommand_Tooltip = "Locator tool"
		End Get
	End Property

	Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
		
		' ShowDialog blocks until the user dismisses the dialog. The same instance is reused on
		' the next click.
		m_frmNew.ShowDialog()
		m_frmNew.Close()
		
	End Sub

	Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
		' Under Option Strict Off, the hook object is converted to IApplication implicitly.
		m_pApp = hook
		
		m_frmNew = New frmLocatorTool
		
	End Sub

End Class
