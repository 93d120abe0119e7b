' Placeholder command that also presents itself as a tool control. Every ICommand and IToolControl
' member returns its type's default or does nothing, so it keeps no state and needs no call order.
Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

<ProgId("DistrictCaption_NET.DistrictCaption")> _
Public Class DistrictCaption
    Implements ESRI.ArcGIS.SystemUI.ICommand, _
                ESRI.ArcGIS.SystemUI.IToolControl


    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' Return Nothing yields 0 for Integer and False for Boolean under VB rules, so Bitmap,
            ' HelpContextID and hWnd report 0 and Checked and Enabled report False.
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' vbNullString is a null string reference, which the string properties return here.
            Return vbNullString
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return vbNullString
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return vbNullString
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return vbNullString
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return vbNullString
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return vbNullString
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Return
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook passed in is not stored, so no member can reach the hosting application.
        Return
    End Sub

    ''' <summary>
    ''' A zero handle gives the framework no window to host for this control.
    ''' </summary>
    Private ReadOnly Property IToolControl_hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' With an empty body the function returns False, the Boolean default, for every bar type.
    ''' </summary>
    Private Function IToolControl_OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop

    End Function

    Private Sub IToolControl_OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
        Return
    End Sub

End Class
