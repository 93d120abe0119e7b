' Provides a "Repair Plan Geography" command that rebuilds the plan geography of the current
' districting plan. OnCreate keeps the application hook and the districting extension returned by
' GetPlanProperties. Enabled allows a click only while that extension exists, is switched on,
' holds a valid plan and is in an edit session. OnClick then passes the plan and the application
' to a PlanGeographyUtil and calls PopulatePlanGeog. The finalizer drops both stored references.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI

Imports pelvaVan
Imports esriDistGenPF.PlanGeographyUtil
Imports esriDistGenPlan


<ProgId("RepairPlanGeography_NET.RepairPlanGeography"), Guid("CFB65F30-6E79-4298-954A-FA1B808FE34F")> _
Public Class RepairPlanGeography
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Call cleanup code during termination
    ''' </summary>
    '''
    '''
    '''---------------------------------------------------------------------------------------
    Protected Overloads Overrides Sub Finalize()
        ' Runs on the garbage collector's finalizer thread, clearing the fields before the base
        ' finalizer runs.
        Class_Terminate_Renamed()

        MyBase.Finalize()
    End Sub

    '    arcMap.Application - IApplication
    Private m_pApp As IApplication

    '    DistrictingExtension - IDxExtension
    Private m_pDxExtension As pelvaVan.IDxExtension

    ''' <summary>
    ''' Drops the references to the application and the extension, so this command no longer holds
    ''' the COM objects behind them.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        'set the hook to nothing
        m_pApp = Nothing

        m_pDxExtension = Nothing
    End Sub

    ''' <summary>
    ''' The getter assigns nothing, so Bitmap returns the default 0 and no image handle is supplied.
    ''' </summary>
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Repair Plan Geography"
        End Get
    End Property

    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    ''' <summary>
    ''' Returns the default False, so the command never shows as checked.
    ''' </summary>
    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Starts False so that every early Exit Property reports disabled; the null test comes
            ' first because the later casts and calls need a live extension.
            ICommand_Enabled = False
            If (m_pDxExtension Is Nothing) Then Exit Property

            'test if the extension is enabled
            Dim pDxExtConfig As IExtensionConfig = m_pDxExtension
            If pDxExtConfig.State <> esriExtensionState.esriESEnabled Then Exit Property

            'test to see if plan is valid
            If m_pDxExtension.IsValid = False Then Exit Property

            ' are we editing?
            Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension
            ' Repair is offered only inside an edit session; with any other edit state the command
            ' stays disabled.
            If pDxEdit.EditState <> pelvaVan.esriDxEditState.esriDxStateEditing Then Exit Property

            ICommand_Enabled = True
        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ' Topic number looked up in the help file named by g_sHelpFile.
            ICommand_HelpContextID = 1019
        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Repair plan geography if it's corrupt."
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Repairplan geography"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Repair plan geography"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        Dim pPlan As esriDistGenPlan.IPlanProperties
        ' OnClick does not recheck the extension or plan; it relies on the framework running the
        ' click only after Enabled has passed all of its checks.
        pPlan = m_pDxExtension.Plan

        'Instantiate PlanGeographyUtil class
        Dim pPlanGeogUtil As esriDistGenPF.PlanGeographyUtil
        pPlanGeogUtil = New esriDistGenPF.PlanGeographyUtil

        ' Hands the utility the same application hook this command received in OnCreate.
        pPlanGeogUtil.App = m_pApp

        pPlanGeogUtil.PopulatePlanGeog(pPlan, False, False)

        pPlanGeogUtil = Nothing
        pPlan = Nothing

    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is stored as the IApplication and used to fetch the extension; a Nothing result
        ' is tolerated, since Enabled then reports disabled.
        m_pApp = hook
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub

End Class
