' Provides a "Stop Editing" command that ends the plan's edit session. When edits are pending,
' they are saved without asking if g_bImportPlan is set; otherwise the user answers a Yes/No
' prompt to save or discard. When nothing was edited, the edit session is cleaned up and the
' selection layer is redrawn. Every path ends by setting the state to esriDxStateNotEditing, which
' switches Start Editing back on.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports pelvaVan


<ProgId("StopEditing_NET.StopEditing"), Guid("E480E5AB-0F0F-44F6-93AD-CA75BC017553")> _
Public Class StopEditing
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Call cleanup code during termination
    ''' </summary>
    '''
    '''
    '''---------------------------------------------------------------------------------------
    Protected Overloads Overrides Sub Finalize()
        ' Clears the stored references before the base finalizer runs.
        Class_Terminate_Renamed()

        MyBase.Finalize()
    End Sub

    '    DistrictingExtension - IDxExtension
    Private m_pDxExtension As pelvaVan.IDxExtension

    '    arcMap.Application - IApplication
    Private m_pApp As IApplication
    ''' <summary>
    ''' Releases the extension and application references held since OnCreate.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        'set the hook to nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub

    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Stop Editing"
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

    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Enabled only when the extension is switched on, the plan is valid and the state is
            ' exactly esriDxStateEditing; every other outcome stays False.
            ICommand_Enabled = False
            'test if a extension is loaded
            If Not m_pDxExtension Is Nothing Then
                Dim pDxExtConfig As IExtensionConfig = m_pDxExtension
                If pDxExtConfig.State <> esriExtensionState.esriESEnabled Then Exit Property
                'test to see if plan is valid
                If m_pDxExtension.IsValid Then
                    Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension
                    If pDxEdit.EditState = pelvaVan.esriDxEditState.esriDxStateEditing Then
                        ICommand_Enabled = True
                    End If
                End If
            End If
        End Get
    End Property



    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1022
        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Stop editing the plan."
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "StopEditing"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Stop editing"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension
        Dim pDxProperties As pelvaVan.IDxProperties = m_pDxExtension
        Dim pFileOperations As pelvaVan.IFileOperations = New pelvaVan.FileOperations()
        ' The document is used only to refresh the view in the no-edits branch.
        Dim pMxDoc As IMxDocument = m_pApp.Document
        Dim resp As Short

        If pDxEdit.HasEdits = True Then
            ' g_bImportPlan is reset right after use, so the unprompted save applies to this one
            ' stop only.
            If g_bImportPlan = True Then
                pDxEdit.SaveEdits(True)
                pDxEdit.HasEdits = False
                pFileOperations.SaveEdits(m_pDxExtension)
                g_bImportPlan = False
            Else
                ' With YesNo buttons, any answer other than Yes, including closing the box, falls
                ' to the discard branch.
                resp = CShort(MsgBox("Save Edits?", MsgBoxStyle.YesNo, "Save Edits"))
                If resp = MsgBoxResult.Yes Then
                    pDxEdit.SaveEdits(True)
                    pDxEdit.HasEdits = False
                    pFileOperations.SaveEdits(m_pDxExtension)
                Else
                    ' SaveEdits(False) drops the pending edits, and no FileOperations write
                    ' happens on this path.
                    pDxEdit.SaveEdits(False)
                    pDxEdit.HasEdits = False
                End If
            End If
        Else
            ' Runs only when HasEdits is False; the redraw afterwards covers only the
            ' geo-selection phase.
            pDxEdit.CleanUpEditing()      ' need to caputure layers/datasets that were not touched
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
        End If

        ' Set on every path, so after any click this command disables itself and StartEditing can
        ' enable again.
        pDxEdit.EditState = pelvaVan.esriDxEditState.esriDxStateNotEditing

        pFileOperations = Nothing
        pDxProperties = Nothing
        pDxEdit = Nothing

    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' A Nothing extension here leaves Enabled returning False.
        m_pDxExtension = GetPlanProperties(m_pApp)


    End Sub


End Class
