' Adds an ArcMap command that sets the whole plan's summary level to block group level and then
' redraws the map. OnCreate caches the application, its document and the extension object, and
' Enabled and OnClick both depend on those fields, so OnCreate has to run first. Enabled offers
' the command only during an edit session and only while the plan's MaxLevel is below block group.
' ExplodeMenu lists this class as its second entry by the ProgId declared here, so the two strings
' must stay identical.
Option Strict Off
Option Explicit On
Imports pelvaVan
Imports elneVo
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<System.Runtime.InteropServices.ProgId("ExplodeBlockGroup_NET.ExplodeBlockGroup")> _
Public Class ExplodeBlockGroup
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Comes from GetPlanProperties and is later cast to IDxEdit. Enabled treats Nothing as
    ''' "command unavailable".
    ''' </summary>
    Private m_pDxExtension As IDxExtension

    'Class Destructor
    Private Sub Class_Terminate_Renamed()
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property


    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption

        Get
            ICommand_Caption = "Block Group Level"
        End Get
    End Property


    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category

        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property


    ''' <summary>
    ''' The empty getter returns False, so the command is never shown as checked.
    ''' </summary>
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    ''' <summary>
    ''' The gates are nested, so each later test runs only if the earlier ones pass. For example,
    ''' with editing on and MaxLevel equal to esriBlockGroupLevel, the final comparison fails and
    ''' the result stays False.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled

        Get
            Dim pPlanProperties As IPlanProperties
            Dim pDxEdit As IDxEdit

            ICommand_Enabled = False
            If Not m_pDxExtension Is Nothing Then
                pPlanProperties = m_pDxExtension.Plan
                ' An implicit COM interface conversion that Option Strict Off permits. It throws
                ' if the extension does not implement IDxEdit.
                pDxEdit = m_pDxExtension
                If m_pDxExtension.IsValid Then
                    If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                        ' The strict less-than stops the command from being offered once the plan
                        ' has already reached this level or gone past it in the enumeration order.
                        If pPlanProperties.MaxLevel < esriGeographyLevel.esriBlockGroupLevel Then
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID

        Get
            ICommand_HelpContextID = 1033

        End Get
    End Property


    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile

        Get
            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property


    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message

        Get
            ICommand_Message = "Explode the entire plan to the Block Group Level"

        End Get
    End Property


    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name

        Get
            ICommand_Name = "ExplodeBlockGroup"

        End Get
    End Property


    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get
            ICommand_Tooltip = "Explode to Block Group Level"


        End Get
    End Property


    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pPlanGeography As PlanGeography

        ' A fresh PlanGeography is built on each click, and nothing from it is kept after
        ' SetPlanSumLevel returns.
        pPlanGeography = New PlanGeography
        pPlanGeography.SetPlanSumLevel(esriGeographyLevel.esriBlockGroupLevel)
        pPlanGeography = Nothing

        ' Nothing for both the layer and the envelope repaints the geography phase for all layers
        ' over the whole visible extent.
        m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        ' The hook is the running application. The document and extension cached from it serve
        ' every later Enabled and OnClick call.
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub

End Class
