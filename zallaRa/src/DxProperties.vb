Imports System.Runtime.InteropServices
Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

''' <summary>
''' Command listed under "Districting Tools". It keeps no reference to the application because
''' OnCreate ignores the hook.
''' </summary>
<ProgId("DxProperties_NET.DxProperties")> _
Public Class DxProperties
    Implements ICommand

    ''' <summary>
    ''' The getter assigns nothing, so it returns the Integer default of 0 and the framework gets no
    ''' bitmap handle, unlike Explode, which hands over an HBITMAP.
    ''' </summary>
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Districting Properties..."
        End Get
    End Property


    ''' <summary>
    ''' This category matches the one returned by DistrictComboBox and Explode, so all three are
    ''' listed together in the framework's command list.
    ''' </summary>
    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property


    ''' <summary>
    ''' With no assignment the getter returns False, so the command is never drawn as checked.
    ''' </summary>
    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property


    ''' <summary>
    ''' Always enabled, whatever the extension or edit state.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ICommand_Enabled = True

        End Get
    End Property


    ''' <summary>
    ''' Returns 0, while the other commands return a context ID such as 1001 or 1033.
    ''' </summary>
    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing instead of g_sHelpFile, so no help file is linked to this command.
    ''' </summary>
    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property


    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Districting Properties"
        End Get
    End Property


    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "DxProperties"
        End Get
    End Property


    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Districting Properties"
        End Get
    End Property


    ''' <summary>
    ''' Clicking runs no code, so choosing the command changes no plan or extension state.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub
End Class
