' A class registered under a COM ProgId that implements both ITool and ICommand with empty
' members. Every property therefore returns the default of its type: 0 for integers, Nothing for
' strings, False for booleans. The two functions return False, and the handlers for create, click,
' mouse, keyboard and refresh events do nothing. No field holds state, and OnCreate ignores the
' application hook.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI

<System.Runtime.InteropServices.ProgId("UnlockPlanGeography_NET.UnlockPlanGeography")>
Public Class UnlockPlanGeography
    Implements ITool, ICommand
    '
    '  Class:      UnlockPlanGeography
    '
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property

    ''' <summary>
    ''' Caption, Category, Message, Name, Tooltip and HelpFile all return Nothing.
    ''' </summary>
    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property

    ''' <summary>
    ''' Enabled returns False, so ArcMap shows the command as disabled.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get

        End Get
    End Property

    ''' <summary>
    ''' A cursor handle of 0 is returned.
    ''' </summary>
    Private ReadOnly Property ITool_Cursor() As Integer Implements ITool.Cursor
        Get

        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick

    End Sub

    ''' <summary>
    ''' The hook is not stored, so none of the other members have an application to work with.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    ''' <summary>
    ''' Returns False, the default for a Boolean function.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ITool.Deactivate

    End Function

    Private Function ITool_OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ITool.OnContextMenu

    End Function

    Private Sub ITool_OnDblClick() Implements ITool.OnDblClick

    End Sub

    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown

    End Sub

    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyUp

    End Sub

    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseDown

    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseMove

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseUp

    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ITool.Refresh

    End Sub

End Class
