' Provides a "Save Edits" command that commits pending plan edits while leaving the edit session
' open. OnCreate stores the application hook and the districting extension. Enabled turns the
' command on only when the plan is valid, editing is active and HasEdits is set. OnClick writes
' the edits through FileOperations, then commits the edit session with SaveEdits(True). It then
' clears HasEdits, so the command greys out until the next edit.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports pelvaVan

<ProgId("SaveEdits_NET.SaveEdits"), Guid("72CF9512-5CFE-4D7B-9940-EEC2015098AC")> _
Public Class SaveEdits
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
            ICommand_Caption = "Save Edits"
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
            ' Defaults to disabled; only the last line can switch it on.
            ICommand_Enabled = False

            ' Casting a Nothing extension yields Nothing without error, so this cast can precede
            ' the null check; pDxEdit is read only after that check passes.
            Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension

            If m_pDxExtension Is Nothing Then Exit Property
            If m_pDxExtension.IsValid = False Then Exit Property
            ' VB's And does not short-circuit, so both EditState and HasEdits are read every time.
            ' Editing with no pending edits, for example, evaluates True And False and leaves the
            ' command disabled.
            If pDxEdit.EditState = pelvaVan.esriDxEditState.esriDxStateEditing And pDxEdit.HasEdits Then ICommand_Enabled = True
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
            ICommand_Message = "Save edits made to the plan"
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "SaveEdits"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Save plan edits"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pDxEdit As pelvaVan.IDxEdit = m_pDxExtension
        Dim pDxProperties As pelvaVan.IDxProperties = m_pDxExtension

        Dim pFileOperations As pelvaVan.IFileOperations = New pelvaVan.FileOperations

        ' The file write comes first, then SaveEdits(True) commits the session's changes.
        ' StopEditing performs the same two saves on a Yes answer, but in the opposite order.
        pFileOperations.SaveEdits(m_pDxExtension)
        pDxEdit.SaveEdits(True)
        ' Clearing HasEdits disables this command until another edit sets it. EditState is left at
        ' esriDxStateEditing, so the session continues.
        pDxEdit.HasEdits = False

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
