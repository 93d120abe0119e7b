' Declares a "Set Current Workspace" command that is always enabled but does nothing when created
' or clicked; it only supplies its caption, category, message, name and tooltip texts.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' With no Guid attribute, COM interop derives the class ID from the type and assembly names, so
''' renaming either changes the ID.
''' </summary>
<ProgId("SetWorkspace_NET.SetWorkspace")> _
Public Class SetWorkspace
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()


    End Sub

    ''' <summary>
    ''' Returns the default 0, so no image is supplied.
    ''' </summary>
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Set Current Didstricting Workspace..."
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
            ' Enabled unconditionally; unlike the other districting commands, it does not look at
            ' the extension or plan.
            ICommand_Enabled = True

        End Get
    End Property

    ''' <summary>
    ''' Returns the default 0, so no help topic is linked.
    ''' </summary>
    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, so no help file is named.
    ''' </summary>
    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Set current workspace."
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "SetCurrentWorkspace"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Set Current Workspace"
        End Get
    End Property

    ''' <summary>
    ''' Clicking runs no code.
    ''' </summary>
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

    End Sub

    ''' <summary>
    ''' The hook is ignored and nothing is stored.
    ''' </summary>
    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

End Class
