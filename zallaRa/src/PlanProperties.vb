' Adds a Plan Properties command that opens frmPlanProperties for the current application.
' OnCreate only stores the hook. Enabled looks up the districting extension on every call and
' requires it to be switched on and to hold a valid plan, so the command follows plan state
' without caching. OnClick builds a fresh form each time, passes it the application and disposes
' it once the modal dialog closes.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports pelvaVan
Imports ESRI.ArcGIS.esriSystem

<ProgId("PlanProperties_NET.PlanProperties"), Guid("31103C93-7C1B-4893-8937-FFC996CD1E54")> _
Public Class PlanProperties
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As IApplication
    ''' <summary>
    ''' Holds the dialog only for the span of one OnClick; it is reset to Nothing afterwards so no
    ''' form outlives a click.
    ''' </summary>
    Private m_frmPlanProp As frmPlanProperties

    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        m_frmPlanProp = New frmPlanProperties
        ' Only the application is handed to the form. Unlike DistrictOptions, no plan object is
        ' passed in.
        m_frmPlanProp.AppCurrent = m_pApp
        m_frmPlanProp.ShowDialog()
        m_frmPlanProp.Close()
        m_frmPlanProp.Dispose()
        m_frmPlanProp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Dim bmp As Integer
            Return bmp
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            Return "Plan Properties..."
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get
            Dim bState As Boolean
            Return bState
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim bSt As Boolean = False
            ' Looked up fresh on each Enabled query rather than cached, so the result tracks plans
            ' opened or closed after the command was created.
            Dim pPlanProp As IDxExtension = GetPlanProperties(m_pApp)
            Dim pExtConfig As IExtensionConfig
            If Not pPlanProp Is Nothing Then
                pExtConfig = pPlanProp
                If pExtConfig.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then
                    ' IsValid is read only after the state check. An extension that is switched on
                    ' but has no valid plan still leaves the command disabled.
                    If pPlanProp.IsValid Then
                        bSt = True
                    End If
                End If
            End If
            pExtConfig = Nothing
            pPlanProp = Nothing
            Return bSt
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return 1016
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            Return "Plan properties"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            Return "Plan Properties"
        End Get
    End Property

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        ' ArcMap passes the IApplication as hook; nothing else is resolved at creation.
        m_pApp = hook
    End Sub

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get

            Return "Plan Properties"
        End Get
    End Property

    Private Sub Class_Terminate_Renamed()
        m_pApp = Nothing
    End Sub
End Class
