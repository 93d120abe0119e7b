' An ArcGIS toolbar command that previews districting statistics for the current selection. The
' constructor first loads the app home and help-file path from the INI file. OnCreate receives the
' application hook, looks up the districting extension through UtilityFunctions.GetPlanProperties,
' and keeps it as both its properties and extension interfaces. The framework polls Enabled, which
' turns the command on only when the extension is enabled, valid, has a selection, has AutoPreview
' off and is in the editing state. OnClick then asks the extension's PlanStatistics object to
' preview the selection.
Option Strict Off
Option Explicit On

Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

<System.Runtime.InteropServices.ProgId("PreviewStatistics_NET.PreviewStatistics"), System.Runtime.InteropServices.Guid("32110C93-9E44-4595-9989-CE78A844E5EB")> _
Public Class PreviewStatistics
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' This is the same extension object as m_pDxProperties. m_pExtConfig and m_pDxEdit are casts
    ''' of it that are refreshed on each Enabled check.
    ''' </summary>
    Private m_pDxExtension As pelvaVan.IDxExtension
    Private m_pPlanStatistics As pelvaVan.PlanStatistics
    Private m_pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig
    Private m_pDxEdit As pelvaVan.IDxEdit
    Private m_pDxProperties As pelvaVan.IDxProperties

    ''' <summary>
    ''' Fills g_AppHome and g_sHelpFile, so HelpFile has a value as soon as the command is
    ''' constructed.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        Call UtilityFunctions.SetAppHome()

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()

        m_pApp = Nothing
        m_pDxExtension = Nothing
        m_pPlanStatistics = Nothing
        m_pExtConfig = Nothing
        m_pDxEdit = Nothing
        m_pDxProperties = Nothing

    End Sub
    ' Description of the Command
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Preview Statistics"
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
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim lOK As Boolean = False
            Dim bSelection As Boolean

            Dim bValid As Boolean
            ' Assigning Nothing here just yields Nothing, so this line is fine before OnCreate.
            ' The other casts wait for the null check below.
            m_pDxProperties = m_pDxExtension
            If Not m_pDxExtension Is Nothing Then
                m_pExtConfig = m_pDxExtension
                ' The extension's state is checked before IsValid, so a disabled extension is not
                ' queried any further.
                If m_pExtConfig.State = esriExtensionState.esriESEnabled Then
                    bValid = m_pDxExtension.IsValid()
                    If bValid Then
                        m_pDxEdit = m_pDxExtension
                        bSelection = m_pDxProperties.Selection
                        If bSelection Then
                            ' The command is offered only while AutoPreview is off and editing is
                            ' active; every failed condition leaves lOK False.
                            If Not m_pDxProperties.AutoPreview Then
                                If m_pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                                    lOK = True
                                End If
                            End If
                        End If
                    End If
                End If

            End If
            ICommand_Enabled = lOK
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim lContextId As Integer

            ' Topic ID looked up within the help file named by g_sHelpFile.
            lContextId = 1017
            ICommand_HelpContextID = lContextId
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property
    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "PreviewStats"
        End Get
    End Property
    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The statistics object is fetched fresh on each click and released afterwards. This
        ' relies on Enabled having confirmed that the extension exists, since a Nothing extension
        ' would fail here.
        m_pPlanStatistics = m_pDxExtension.PlanStatistics
        m_pPlanStatistics.PreviewSelection()
        m_pPlanStatistics = Nothing

    End Sub
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook passed in is the hosting application.
        m_pApp = hook

        'initialize the ExtensionClient
        m_pDxProperties = UtilityFunctions.GetPlanProperties(m_pApp)
        ' The same object is stored as its extension interface. If GetPlanProperties returned
        ' Nothing, Enabled stays False.
        m_pDxExtension = m_pDxProperties


    End Sub
End Class
