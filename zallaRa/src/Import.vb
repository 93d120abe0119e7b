Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Imports ESRI.ArcGIS.ArcMapUI
Imports zallaRa.InitMain
Imports pelvaVan.clsDxGenHelper
Imports esriDistGenPlan.basDistComp
Imports elneVo.dxImportGen
Imports esriDistGenPF.PlanGeographyUtil
Imports zallaRa.UtilityFunctions

''' <summary>
''' Toolbar command that imports a plan into the districting extension.
''' </summary>
<Runtime.InteropServices.ProgId("Import_NET.Import"), Runtime.InteropServices.Guid("FC5DC90B-446D-4BCF-9365-58A6E339367F")> Public Class Import
	Implements ESRI.ArcGIS.SystemUI.ICommand

	Private m_pApp As IApplication
	Private m_pDxExtension As pelvaVan.IDxExtension
	Public Sub New()
		MyBase.New()
	End Sub

	Private Sub Class_Terminate_Renamed()
		'UPGRADE_NOTE: Object m_pDxExtension may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		m_pDxExtension = Nothing
		'UPGRADE_NOTE: Object m_pApp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		m_pApp = Nothing
	End Sub

	ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
		Get
			
		End Get
	End Property

	ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
		Get
			ICommand_Caption = "Import Plan..."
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

	''' <summary>
	''' The extension is looked up only once, in OnCreate, so if it was Nothing then this command
	''' stays disabled. Enabled requires all four: the extension exists, its state is enabled, it is
	''' valid, and its edit state is esriDxStateEditing.
	''' </summary>
	ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
		Get
			
			Dim pEditor As pelvaVan.IDxEdit
			Dim bImport As Boolean = False
            Dim myExtension As ESRI.ArcGIS.esriSystem.IExtensionConfig
            If m_pDxExtension Is Nothing = False Then
                myExtension = m_pDxExtension
                If myExtension.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then
                    If m_pDxExtension.IsValid = True Then
                        pEditor = m_pDxExtension
                        If pEditor.EditState = pelvaVan.esriDxEditState.esriDxStateEditing Then
                            bImport = True
                        Else
                            bImport = False
                        End If
                    Else
                        bImport = False
                    End If
                Else
                    bImport = False
                End If
            Else
                bImport = False
            End If
            'UPGRADE_NOTE: Object myExtension may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            myExtension = Nothing
            'UPGRADE_NOTE: Object pEditor may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            pEditor = Nothing
            ICommand_Enabled = bImport
		End Get
	End Property

	ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
		Get
			ICommand_HelpContextID = 1008
		End Get
	End Property

	ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
		Get
			ICommand_HelpFile = g_sHelpFile
		End Get
	End Property

	ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
		Get
			ICommand_Message = "Import plan"
		End Get
	End Property

	ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
		Get
			ICommand_Name = "Import Plan"
		End Get
	End Property

	ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
		Get
			ICommand_Tooltip = "Import plan"
		End Get
	End Property

	''' <summary>
	''' Nothing runs unless the user answers Yes. Tables are filled first, then geography, then
	''' statistics. Geography, statistics and HasEdits are only touched when table population
	''' returns True.
	''' </summary>
	Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

		Dim pPlanProp As esriDistGenPlan.IPlanProperties
		Dim pPopDxTables As elneVo.dxImportGen
		Dim pPopGeog As esriDistGenPF.PlanGeographyUtil
		Dim pEditor As pelvaVan.IDxEdit

		'Confirm the import by displaying a warning message to the user
		
		If MsgBox("You cannot undo imported districts. Continue to import?", MsgBoxStyle.YesNo, "Import Plan") = MsgBoxResult.Yes Then
			'Continue with import

			'Get the plan properties used for the import and statistics update
			pPlanProp = m_pDxExtension.Plan

			'Populate the plan tables
			pPopDxTables = New elneVo.dxImportGen
			Dim bTestImp As Boolean = pPopDxTables.PopulateDxPlanTable(pPlanProp)

			'Repopulate the plan geography
			If bTestImp = True Then
				pPopGeog = New esriDistGenPF.PlanGeographyUtil
				pPopGeog.App = m_pApp
                pPopGeog.PopulatePlanGeog(pPlanProp, False, True)

				'Repopulate all the statistics
				m_pDxExtension.PlanStatistics.PopulateAllStatsForm()
                pEditor = m_pDxExtension
				' Marks the plan as edited, because imported districts cannot be undone.
				pEditor.HasEdits = True
				
			End If

			' This flag is set whenever the user confirmed, even if PopulateDxPlanTable returned
			' False.
			g_bImportPlan = True
		End If

		'UPGRADE_NOTE: Object pPlanProp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		pPlanProp = Nothing
		'UPGRADE_NOTE: Object pPopGeog may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		pPopGeog = Nothing
		'UPGRADE_NOTE: Object pEditor may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		pEditor = Nothing
		'UPGRADE_NOTE: Object pPopDxTables may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		pPopDxTables = Nothing
	End Sub

	''' <summary>
	''' The hook is the application. The extension is fetched once here and cached for Enabled and
	''' OnClick.
	''' </summary>
	Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
	End Sub

	Private Sub m_pStats_OnTabChange(ByRef TabName As String)
        'Do nothing at this time.
	End Sub

End Class
