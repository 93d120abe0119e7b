' Provides an ArcMap command that opens a modal attribute-query dialog for selecting source
' geography. OnCreate caches the hosting application and the extension returned by
' GetPlanProperties, and both Enabled and OnClick read that cached extension, so OnCreate must run
' first. Enabled allows the command only while the extension is enabled, valid and in an edit
' session. OnClick builds a new frmAttQuery on each click, hands it the application, shows it
' modally and then releases it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports esriDistGenPlan
Imports pelvaVan
Imports esriDistGenUM

<ProgId("SelectAttribute_NET.SelectAttribute"), Guid("1FB81F34-76C4-472B-9179-33FA10BF72DB")> _
Public Class SelectAttribute
    Implements ICommand

#Region "Member variables"
    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension
    Private m_frmQuery As frmAttQuery
#End Region

#Region "Class Constructor and Deconstructors"
    ''' <summary>
    ''' Runs at construction, so SetAppHome has been called before HelpFile reads g_AppHome.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        UtilityFunctions.SetAppHome()
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops the references to the form, extension and application when the object is finalized.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_frmQuery = Nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
#End Region

    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Select by Attributes"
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
    ''' Each check depends on the previous one: extension present, then enabled, then valid, then
    ''' editing. The command is enabled only if all four pass.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pConfig As IExtensionConfig
            Dim pEdit As IDxEdit

            ' Starts as False, so any check that fails leaves the command disabled.
            ICommand_Enabled = False
            If Not m_pDxExtension Is Nothing Then
                pConfig = CType(m_pDxExtension, IExtensionConfig)
                If pConfig.State = esriExtensionState.esriESEnabled Then
                    pEdit = CType(m_pDxExtension, IDxEdit)
                    If m_pDxExtension.IsValid Then 'we have a valid extension
                        If pEdit.EditState = esriDxEditState.esriDxStateEditing Then 'we are in an edit session
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If
            pEdit = Nothing
            pConfig = Nothing

        End Get
    End Property
    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Const ID As Integer = 1019
            ICommand_HelpContextID = ID
        End Get
    End Property
    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ' Appends a path that begins with a backslash, so g_AppHome is expected without a
            ' trailing separator.
            ICommand_HelpFile = g_AppHome + "\help\dxdist.chm"
        End Get
    End Property
    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Select Source Geography by Census Attributes"
        End Get
    End Property
    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Attribute Selection"
        End Get
    End Property
    ''' <summary>
    ''' Blocks until the dialog closes. Close and Dispose then free the form's window resources, and
    ''' the next click builds a fresh form.
    ''' </summary>
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick


        Dim pPlan As IPlan
        Dim frmQuery As frmAttQuery
        pPlan = m_pDxExtension.Plan
        frmQuery = New frmAttQuery
        frmQuery.SetUp(m_pApp)
        frmQuery.ShowDialog()
        frmQuery.Close()
        frmQuery.Dispose()
        frmQuery = Nothing
    End Sub
    ''' <summary>
    ''' The hook is the hosting application. The extension is looked up once here and cached for
    ''' Enabled and OnClick.
    ''' </summary>
    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, IApplication)
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub
    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
