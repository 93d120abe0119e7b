' Toolbar command that opens the Districting for ArcGIS help file at a fixed topic. OnCreate
' stores the hosting application and calls InitMain.SetAppHome, and Enabled then checks which kind
' of application that is. In ArcMap the command is enabled only when the districting extension can
' be found. In ArcCatalog it is always enabled, and in any other host it stays disabled.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI

<ProgId("DistHelp_NET.DistHelp")> <Guid("B9D3BAA1-71CC-4d56-A549-4D2761F758E2")> _
Public Class DistHelp
    Implements ESRI.ArcGIS.SystemUI.ICommand
    ''' <summary>
    ''' Set in OnCreate; Enabled type-tests it to tell ArcMap from ArcCatalog.
    ''' </summary>
    Dim m_pApp As IApplication

    Private Sub Class_Initialize_Renamed()

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pApp = Nothing
    End Sub

    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "ESRI Districting Help"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'verify that the extension is turned on

            Dim bEnable As Boolean

            bEnable = False
            If TypeOf m_pApp Is IMxApplication Then
                Dim pDxExtension As pelvaVan.IDxExtension
                ' The extension is looked up again on each Enabled query and released right away,
                ' so no reference is kept between calls.
                pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
                If Not pDxExtension Is Nothing Then bEnable = True
                pDxExtension = Nothing
            ElseIf TypeOf m_pApp Is IGxApplication Then
                bEnable = True
            End If

            ICommand_Enabled = bEnable

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Const cGetHelp As Integer = 1015
            ICommand_HelpContextID = cGetHelp
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ' The help path is shared through InitMain.g_sHelpFile, which OnClick also passes to
            ' the help viewer.
            ICommand_HelpFile = InitMain.g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Districting for ArcGIS Help"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Districting for ArcGIS Help"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Launch the help system for Districting for ArcGIS. This help system is installed with the product."
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Opens the help file at topic ID 1009 with no owner window.
        System.Windows.Forms.Help.ShowHelp(Nothing, InitMain.g_sHelpFile, System.Windows.Forms.HelpNavigator.TopicId, "1009")
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' SetAppHome runs when the command is created, before any click can open the help.
        InitMain.SetAppHome()
    End Sub
End Class
