' Provides a "Start Editing" command that opens an edit session on the current districting plan.
' OnCreate keeps the application hook and the extension returned by GetPlanProperties. Enabled
' gates the command on the extension's state. OnClick casts the extension to IDxEdit and calls
' StartEditing. Once the extension reports esriDxStateEditing, this command turns off and
' StopEditing turns on.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem

<ProgId("StartEditing_NET.StartEditing"), Guid("81053F7E-8ABC-4599-B3B3-7F32C929BC54")> _
Public Class StartEditing
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Call cleanup code during termination.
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
            ICommand_Caption = "Start Editing"
        End Get
    End Property

    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    ''' <summary>
    ''' Returns the default False, so the command never shows as checked.
    ''' </summary>
    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get

    End Property

    ''' <summary>
    ''' Turns on whenever the extension is switched on, the plan is valid and the state is anything
    ''' but esriDxStateEditing. This mirrors Stop Editing, so for a valid plan exactly one of the two is
    ''' enabled.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Starts False, so an early exit on a switched-off extension, or any failed nested
            ' test, reports disabled.
            ICommand_Enabled = False

            If Not m_pDxExtension Is Nothing Then
                Dim pDxExtConfig As IExtensionConfig = m_pDxExtension
                If pDxExtConfig.State <> esriExtensionState.esriESEnabled Then Exit Property

                If m_pDxExtension.IsValid Then
                    Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension
                    If pDxEdit.EditState <> pelvaVan.esriDxEditState.esriDxStateEditing Then
                        ICommand_Enabled = True
                    End If
                End If
            End If
        End Get
    End Property


    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ' Uses the same topic number as SaveEdits and StopEditing.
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
            ICommand_Message = "Start editing the plan."
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "StartEditing"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Start editing"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pDxEdit As pelvaVan.IDxEdit 'Can't assign values - should already happen!

        ' The same extension object serves as IDxEdit, so StartEditing acts on the plan that
        ' Enabled just validated.
        pDxEdit = m_pDxExtension
        pDxEdit.StartEditing()

        pDxEdit = Nothing
    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' A Nothing extension here leaves Enabled returning False, so the click code is never
        ' reached with no extension.
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub


End Class
