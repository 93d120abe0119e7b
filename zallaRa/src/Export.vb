' Adds a command that exports the current plan through PlanManager. Enabled allows it only when
' the extension exists, is switched on, is valid and has no edit session open, which is the
' opposite edit-state test from the explode commands. OnClick reads the plan's ID and workspace
' path from the extension and passes both to ExportPlanGen. OnClick has no null checks of its own
' and relies on Enabled having passed first.
Option Strict Off
Option Explicit On
Imports pelvaVan
Imports elneVo
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' The Guid keeps the COM class ID fixed across rebuilds, alongside the ProgId used to find the
''' command.
''' </summary>
<System.Runtime.InteropServices.ProgId("Export_NET.Export"), System.Runtime.InteropServices.Guid("765C7EDE-E701-49FF-9F7B-DBA0AE3E1735")> _
Public Class Export
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    ''' <summary>
    ''' Only the extension is cached, because this command reads plan data and never redraws the
    ''' map.
    ''' </summary>
    Private m_pDxExtension As IDxExtension

    'Class Destructor
    Private Sub Class_Terminate_Renamed()
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property


    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption

        Get
            ICommand_Caption = "Export Plan..."
        End Get
    End Property


    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category

        Get
            ICommand_Category = "Districting Tools"

        End Get
    End Property


    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' The tests are nested in order: extension present, extension state enabled, extension valid,
    ''' then not editing. Failing any of them leaves the result False.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled

        Get
            Dim pDxEdit As IDxEdit
            Dim pExtension As IExtensionConfig

            ICommand_Enabled = False

            If Not m_pDxExtension Is Nothing Then
                pDxEdit = m_pDxExtension
                ' IExtensionConfig is obtained from the same object, so a disabled extension greys
                ' out the command even when its plan is valid.
                pExtension = m_pDxExtension

                If pExtension.State = esriExtensionState.esriESEnabled Then
                    If m_pDxExtension.IsValid Then
                        ' Requires that no edit session be open, the reverse of the explode
                        ' commands, which require editing.
                        If pDxEdit.EditState = esriDxEditState.esriDxStateNotEditing Then
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If

            pDxEdit = Nothing
            pExtension = Nothing
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID

        Get
            ICommand_HelpContextID = 1008

        End Get
    End Property


    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile

        Get
            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property


    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message

        Get
            ICommand_Message = "Export plan"

        End Get
    End Property


    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name

        Get
            ICommand_Name = "Export Plan"

        End Get
    End Property


    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get
            ICommand_Tooltip = "Export plan"

        End Get
    End Property


    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pPlanProperties As IPlanProperties
        Dim pPlanManager As PlanManager
        Dim lPlanId As Integer
        Dim sOut As String

        'Export code
        pPlanProperties = m_pDxExtension.Plan
        ' The plan ID and the workspace path are read together from the same plan object so that
        ' both refer to one plan.
        lPlanId = pPlanProperties.PlanID
        sOut = pPlanProperties.PlanWorkspacePath

        pPlanManager = New PlanManager
        ' A new PlanManager is created on each click. No handler surrounds this call, so any
        ' exception it raises leaves OnClick.
        Call pPlanManager.ExportPlanGen(sOut, lPlanId)

        pPlanProperties = Nothing
        pPlanManager = Nothing
    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Option Strict Off allows the Object hook to be assigned to IApplication without an
        ' explicit cast.
        m_pApp = hook
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub

End Class
