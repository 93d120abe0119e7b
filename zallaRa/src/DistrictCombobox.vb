' Puts a district drop-down on an ArcMap toolbar as a command that also supplies its own window.
' OnCreate takes the application hook, looks up the districting extension and builds the
' DistrictToolsComboBoxCtrl, which the host then embeds through hWnd. The Enabled getter, which
' the host polls, also keeps the control in step with the plan: it re-reads the plan, refreshes
' the control, and repopulates the list when the list looks stale. IDistrictComboBox.Update lets
' outside code force the same repopulation.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.SystemUI
Imports System
Imports System.Runtime.InteropServices
Imports pelvaVan
Imports esriDistGenPlan
Imports elneVo
Imports System.Windows.Forms

<ProgId("DistrictComboBox_NET.DistrictComboBox"), Guid("D412BDF5-6449-40CA-BE55-3A3071E56DC0")> _
Public Class DistrictComboBox
    Implements ICommand, IToolControl, IDistrictComboBox

    Private m_pApp As IApplication
    ''' <summary>
    ''' Districting extension looked up in OnCreate; the same object is also viewed as IDxProperties
    ''' and IExtensionConfig, and is handed to the control as its plan properties.
    ''' </summary>
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Re-read from the extension on each Enabled poll; m_pPlanProps is that same plan object seen
    ''' through IPlanProperties.
    ''' </summary>
    Private m_pPlan As IPlan
    Private m_pExtConfig As IExtensionConfig
    Private m_pPlanProps As IPlanProperties
    ''' <summary>
    ''' Created in OnCreate and given to the host as a window through hWnd.
    ''' </summary>
    Private m_ctrlDistrict As DistrictToolsComboBoxCtrl

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_ctrlDistrict = Nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
        m_pPlan = Nothing
        m_pExtConfig = Nothing
        m_pPlanProps = Nothing
        m_pExtConfig = Nothing
    End Sub

    ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property


    ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "District ComboBox"
        End Get
    End Property


    ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property


    ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim bHaveState As Boolean = False
            ' The caption label is greyed out at the start of every poll and is lit again only
            ' when the extension is enabled and valid.
            m_ctrlDistrict.lblCaption.Enabled = False
            If m_pDxExtension Is Nothing Then
                Exit Property
            End If

            ' The plan is read again on every poll, so a plan that was switched since the last
            ' poll is picked up here.
            m_pPlan = m_pDxExtension.Plan
            m_pPlanProps = m_pPlan
            Dim pDxProps As IDxProperties = m_pDxExtension

            If Not m_pDxExtension Is Nothing Then
                If Not m_ctrlDistrict Is Nothing Then
                    m_ctrlDistrict.Refresh()
                End If
            End If

            ' While the extension reports a selection, the getter leaves with bHaveState never
            ' set, so the command reports disabled.
            If pDxProps.Selection = True Then
                Exit Property
            End If

            If Not m_pDxExtension Is Nothing Then
                m_pExtConfig = m_pDxExtension
                If m_pExtConfig.State = esriExtensionState.esriESEnabled Then
                    If m_pDxExtension.IsValid Then
                        bHaveState = True
                        m_ctrlDistrict.lblCaption.Enabled = True
                        ' The list is rebuilt when it holds only "Unassigned", when its size
                        ' differs from the district count, or when the plan flags a change. For
                        ' example, 5 districts with one numbered 0 give 1 + 4 = 5 items, so
                        ' nothing is rebuilt.
                        If m_ctrlDistrict.cboDistrict.Items.Count <= 1 Or _
                            m_pDxExtension.Plan.Districts.DistrictCount <> _
                                m_ctrlDistrict.cboDistrict.Items.Count Or _
                                m_pPlanProps.DistrictsUpdated = True Then

                            Update()
                            ' The flag is cleared after the rebuild so that the next poll does not
                            ' rebuild again.
                            m_pPlanProps.DistrictsUpdated = False
                        End If
                    End If
                End If
            End If
            ICommand_Enabled = bHaveState
        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1001
        End Get
    End Property


    ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property


    ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            ICommand_Message = "Select a District"
        End Get
    End Property


    ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            ICommand_Name = "DistrictComboBox"
        End Get
    End Property


    ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "Select District"
        End Get
    End Property

    ReadOnly Property IToolControl_hWnd() As Integer Implements IToolControl.hWnd
        Get
            ' The host embeds the control by this handle, which already exists because OnCreate
            ' called CreateControl.
            IToolControl_hWnd = m_ctrlDistrict.Handle.ToInt32

        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick

    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        ' The extension object found here is later cast to IDxExtension, IDxProperties and
        ' IExtensionConfig.
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
        m_ctrlDistrict = New zallaRa.DistrictToolsComboBoxCtrl()
        ' Forces the window handle to be created now, before the host asks for hWnd.
        m_ctrlDistrict.CreateControl()
    End Sub

    Private Sub IDistrictComboBox_Update() Implements IDistrictComboBox.Update
        Update()
    End Sub

    Private Function IToolControl_OnDrop(ByVal barType As esriCmdBarType) As Boolean Implements IToolControl.OnDrop
        ' Only toolbars accept this control; every other bar type is refused.
        If barType = esriCmdBarType.esriCmdBarTypeToolbar Then
            Return True
        End If

        Return False
    End Function

    Private Sub IToolControl_OnFocus(ByVal complete As ICompletionNotify) Implements IToolControl.OnFocus
        m_ctrlDistrict.Refresh()
    End Sub

    ''' <summary>
    ''' Hands the extension to the control, which caches the plan, districts and statistics, and
    ''' then rebuilds the list from them.
    ''' </summary>
    Private Sub Update()
        m_ctrlDistrict.PlanProperties = m_pDxExtension
        m_ctrlDistrict.Populate()
    End Sub
End Class
