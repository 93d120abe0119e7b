' Adds a Districting Tools command that opens the preferences dialog for the active plan. OnCreate
' keeps the application hook and asks GetPlanProperties for the districting extension once.
' Enabled reads that cached object on every UI refresh and turns the command on only while the
' extension is switched on. OnClick fetches the properties again, hands them to frmProperties and
' shows the form modally, so the click does not return until the dialog closes.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports pelvaVan

<ProgId("DistrictOptions_NET.DistrictOptions"), Guid("B75AF4DB-2DBB-425A-8C98-6E854F797A94")> _
Public Class DistrictOptions
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Set once in OnCreate from the hook. OnClick uses the application, and Enabled uses the
    ''' extension cached at creation.
    ''' </summary>
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' OnCreate stores the result of this helper as IDxExtension, and here it is read as
        ' IDxProperties, so the returned object must implement both interfaces or the assignment
        ' throws.
        Dim m_DistrictProperties As IDxProperties = GetPlanProperties(m_pApp)


        Dim m_frmProperties As New frmProperties


        m_frmProperties.PlanProperties = m_DistrictProperties

        ' ShowDialog blocks until the user closes the form. Closing a modal form does not dispose
        ' it, so Close and Dispose below release it explicitly.
        m_frmProperties.ShowDialog()

        m_frmProperties.Close()
        m_frmProperties.Dispose()

        m_frmProperties = Nothing

        m_DistrictProperties = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim bmp As Integer
            ' Returns the Integer default of 0, so no bitmap handle is supplied for the command.
            Return bmp
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Preferences..."
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim bState As Boolean
            ' Uninitialised Boolean, so this is always False and the command never appears
            ' checked.
            Return bState
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim bSt As Boolean = False
            Dim pExtConfig As IExtensionConfig

            ' The field is only set in OnCreate, so if the lookup returned Nothing then, the
            ' command stays disabled for its whole lifetime.
            If Not m_pDxExtension Is Nothing Then

                pExtConfig = m_pDxExtension
                ' Only the extension's switched-on state is tested here; plan validity is not,
                ' unlike the PlanProperties command.
                If pExtConfig.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then

                    bSt = True

                End If

            End If

            pExtConfig = Nothing
            Return bSt

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ' Topic number used together with g_sHelpFile when context help is requested for this
            ' command.
            Return 1017
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Set Preferences"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Preferences"
        End Get
    End Property

    ''' <summary>
    ''' ArcMap passes the IApplication as hook. The document and extension are captured here, before
    ''' Enabled or OnClick can run.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = CType(m_pApp.Document, IMxDocument)

        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

    Private Sub Class_Terminate_Renamed()
        m_pMxDoc = Nothing
        m_pApp = Nothing
        m_pDxExtension = Nothing
    End Sub
End Class
