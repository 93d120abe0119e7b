' Exposes the assign-selection action as an ArcMap command. OnCreate keeps the application hook
' and looks up the districting extension through GetPlanProperties. The Enabled getter consults
' that extension each time the framework asks. OnClick hands the application and the plan's
' current district number to a new AssignDistrict, which does all of the geometry and table work.
' OnClick reads the stored extension, so it relies on OnCreate having run first.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports esriDistGenPlan
Imports pelvaVan

<ProgId("Assign_NET.Assign"), Guid("85F21952-8C61-4631-9005-C11D99F7E1BF")> _
Public Class Assign
    Implements ICommand

    '-------------------------------------------------------------
    'Private variables
    '-------------------------------------------------------------
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    Private m_pDxEdit As IDxEdit
    Private m_pDxProp As IDxProperties

    Private m_pExtConfig As IExtensionConfig
    Private m_pMouseCursor As IMouseCursor

    ''' <summary>
    ''' Runs from the constructor: SetAppHome first, then the cursor helper that OnClick uses.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        SetAppHome()
        m_pMouseCursor = New MouseCursor
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Drops every COM reference the command holds.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
        m_pDxExtension = Nothing
        m_pDxEdit = Nothing
        m_pDxProp = Nothing
        m_pExtConfig = Nothing
    End Sub

    ''' <summary>
    ''' No value is set, so the framework receives 0, the Integer default.
    ''' </summary>
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property


    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            Return "Assign Selection"
        End Get
    End Property
    Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    ''' <summary>
    ''' Returns False, the Boolean default, because the getter sets nothing.
    ''' </summary>
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' The checks are nested so that each cast and property read happens only on a live extension.
    ''' The extension must exist, be in the esriESEnabled state, report itself valid, be in the
    ''' editing state and have Selection set. Any failed step leaves the result False.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim bEnable As Boolean = False
            ' These fields are cast again on every query, so they follow whatever extension
            ' OnCreate stored; a Nothing extension simply gives Nothing for both.
            m_pDxEdit = m_pDxExtension
            m_pDxProp = m_pDxExtension
            If m_pDxExtension Is Nothing = False Then
                m_pExtConfig = m_pDxExtension
                If m_pExtConfig.State = esriExtensionState.esriESEnabled Then
                    If m_pDxExtension.IsValid Then
                        If m_pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                            If m_pDxProp.Selection Then bEnable = True
                        End If
                    End If
                End If
            End If
            ICommand_Enabled = bEnable
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Dim lngHelpID As Integer = 1001
            ICommand_HelpContextID = lngHelpID
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            ICommand_Message = "Assign selected features to district"
        End Get
    End Property
    Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            ICommand_Name = "Assign District"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "Assign selection"
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount

        ' Switches the cursor for the duration of the assignment; cursor code 0 is set back once
        ' Assign returns.
        m_pMouseCursor.SetCursor(2)

        Dim pAssign As IAssignDistrict
        pAssign = New AssignDistrict
        ' The district number is read from the plan at click time, so the selection goes to
        ' whichever district is current at that moment.
        pAssign.Assign(m_pApp, m_pDxExtension.Plan.CurrentDistrictNumber)

        m_pMouseCursor.SetCursor(0)

        t1 = Environment.TickCount
        pAssign = Nothing

    End Sub
    ''' <summary>
    ''' The hook is cast to IApplication, and the extension found here is reused by Enabled and
    ''' OnClick for the life of the command.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = CType(hook, IApplication)
        m_pMxDoc = CType(m_pApp.Document, IMxDocument)
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub
End Class
