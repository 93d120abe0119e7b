' Hosts a sequence of IEWzStep pages in a control with Help, Cancel, Back, Next and Finish
' buttons. The caller must assign WizStepManager before calling FirstStep, because navigation
' checks for it and otherwise only shows a message. m_colHistory holds the visited steps in order,
' and m_pCurrentStep is its last item. Next asks the current step to deactivate, hands it to the
' manager, then appends and activates the step it names. Back removes the last entry and
' reactivates the one before it. After each move, UpdateControls sets Back, Next and Finish from
' the history length and the step's CanFinish.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Drawing
<ProgId("Wizard_NET.Wizard"), ToolboxBitmap(GetType(Wizard), "Wizard.ToolboxBitmap")> Partial Public Class Wizard

#Region "Class Member Variables"
    ''' <summary>
    ''' Minimum size in the host's units, returned as-is by MinWidth and MinHeight.
    ''' </summary>
    Private Const iWizMinWidth As Int16 = 7700
    Private Const iWizMinHeight As Int16 = 2500
    Private Const iWizLineHMargin As Int16 = 100
    Private Const iWizLineVMargin As Int16 = 100
    Private Const iWizLineBottom As Int16 = 480
    Private m_strFont As String
    Private m_iFontSize As Int16
    ''' <summary>
    ''' Step whose Control is currently hosted; after FirstStep it is the last item of m_colHistory.
    ''' </summary>
    Private m_pCurrentStep As IEWzStep
    ''' <summary>
    ''' One-based VB Collection of visited steps, first step at index 1; Back pops from the end.
    ''' </summary>
    Private m_colHistory As Collection
    Private m_pWizManager As IEWzStepManager

    Private Declare Function EnableWindow Lib "user32" (ByVal hWnd As Integer, ByVal fEnable As Integer) As Integer
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
#End Region

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because it sets fonts on the designer-created buttons,
        ' and it creates the history collection that FirstStep and navigation use.
        UserControl_Initialize()
    End Sub

#Region "Command Button Click Events"
    Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        ' Any failure in the sequence jumps to L0; the steps already done are not rolled back.
        On Error GoTo L0

        If CheckWizManager() Then
            ' The return value is ignored, so a step cannot refuse backward navigation the way it
            ' can refuse Next.
            m_pCurrentStep.DeActivate(False)
            Detach()
            ' Drop the current entry; the new last item is the previous step. Example: history
            ' [A,B,C] becomes [A,B] and B is current.
            m_colHistory.Remove(m_colHistory.Count)
            m_pCurrentStep = m_colHistory.Item(m_colHistory.Count)
            ' False tells the step it is being revisited going backwards.
            m_pCurrentStep.Activate(False, m_pWizManager)
            UpdateControls()
            Attach()
            ' Back is disabled only at the first step; focus then moves to Next so it does not
            ' stay on a disabled button.
            If Not cmdBack.Enabled Then If cmdNext.Enabled Then cmdNext.Focus()
        End If
        Exit Sub
L0:
        ShowMessage("Error during initialize of previous step. (" + Err.Description + ")", "Critical error")
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' CheckWizManager is not called here, so a missing manager raises an exception; the
            ' message reports whether that was the cause.
            m_pWizManager.Cancel()
        Catch ex As Exception
            ShowMessage("Error during cancel of Wizard (Wizard manager is nothing: " + CStr(m_pWizManager Is Nothing) + ")", "Error")
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click

        Try
            If CheckWizManager() Then
                m_pWizManager.Finish()
            End If
        Catch ex As Exception
            ShowMessage("Error during close of wizard! (" + Err.Description + ")", "Error")
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Help is delegated to the current step; before FirstStep this throws and the catch
            ' reports it.
            m_pCurrentStep.ShowHelp()
        Catch ex As Exception
            ShowMessage("Error during show of help! (" + Err.Description + ")", "Error")
        End Try
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Try
            If CheckWizManager() Then
                ' A step can refuse to advance by returning False; it then stays current, but
                ' buttons are still refreshed below.
                If m_pCurrentStep.DeActivate(True) Then
                    Detach()
                    ' The manager receives the outgoing step before it is replaced by the step it
                    ' names as next.
                    m_pWizManager.SaveStep(m_pCurrentStep)
                    m_pCurrentStep = m_pCurrentStep.NextStep
                    m_colHistory.Add(m_pCurrentStep)
                    Attach()
                    m_pCurrentStep.Activate(True, m_pWizManager)
                End If
                UpdateControls()
                ' When the new step can finish, Next is disabled, so focus moves to Finish.
                If Not cmdNext.Enabled Then If cmdFinish.Enabled Then cmdFinish.Focus()
            End If
        Catch ex As Exception
            ShowMessage("Error during initialize of next step. (" + Err.Description + ")", "Critical error")
        End Try

    End Sub
#End Region

#Region "Init / Terminate Class"
    Private Sub UserControl_Initialize()
        ' Errors are skipped so one failing setting does not stop the others.
        On Error Resume Next
        m_colHistory = New Collection
        Font = "VERDANA"
        FontSize = 8

    End Sub

    Private Function SetFontSize(ByVal newsize As Int16, ByVal control As Control) As Drawing.Font
        ' Keeps the control's family and style and changes only the size, in points.
        Return New Drawing.Font(control.Font.Name, newsize, control.Font.Style)
    End Function

    ''' <summary>
    ''' Applied to Cancel, Back, Next and Finish; on any error all four fall back to size 8.
    ''' </summary>
    Public WriteOnly Property FontSize() As Int16
        Set(ByVal Value As Int16)
            On Error GoTo L0
            cmdCancel.Font = SetFontSize(Value, cmdCancel)
            cmdBack.Font = SetFontSize(Value, cmdBack)
            cmdNext.Font = SetFontSize(Value, cmdNext)
            cmdFinish.Font = SetFontSize(Value, cmdFinish)
            m_iFontSize = Value
            Exit Property
L0:
            cmdCancel.Font = SetFontSize(8, cmdCancel)
            cmdBack.Font = SetFontSize(8, cmdBack)
            cmdNext.Font = SetFontSize(8, cmdNext)
            cmdFinish.Font = SetFontSize(8, cmdFinish)
            m_iFontSize = 8
        End Set
    End Property

    Private Function SetFontName(ByVal newName As String, ByVal control As Control) As Drawing.Font
        ' Keeps the control's size and style and changes only the family.
        Return New Drawing.Font(newName, control.Font.Size, control.Font.Style)
    End Function

    Public WriteOnly Property FontName() As String
        Set(ByVal Value As String)
            ' On failure, buttons already changed keep the new font and m_strFont stays unchanged.
            On Error GoTo L0
            cmdHelp.Font = SetFontName(Value, cmdHelp)
            cmdCancel.Font = SetFontName(Value, cmdCancel)
            cmdBack.Font = SetFontName(Value, cmdBack)
            cmdNext.Font = SetFontName(Value, cmdNext)
            cmdFinish.Font = SetFontName(Value, cmdFinish)
            m_strFont = Value
            Exit Property
L0:
        End Set
    End Property

    Public WriteOnly Property BgColor() As Integer
        Set(ByVal Value As Integer)
            On Error GoTo L0
            ' Value is an OLE colour integer; a fixed OLE colour is used if conversion fails.
            Me.BackColor = ColorTranslator.FromOle(Value)
            Exit Property
L0:
            Me.BackColor = ColorTranslator.FromOle(12632256)
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FirstStep, Next, Back or Finish; otherwise those calls only show a
    ''' message.
    ''' </summary>
    Public Property WizStepManager() As IEWzStepManager
        Get
            Return m_pWizManager
        End Get
        Set(ByVal Value As IEWzStepManager)
            On Error GoTo L0
            m_pWizManager = Value
            Exit Property
L0:
            ShowMessage("Error during assign of step manager! (" + Err.Description + ")", "Error")
        End Set
    End Property

    Public ReadOnly Property MinWidth() As Integer
        Get
            On Error GoTo L0
            Return iWizMinWidth
L0:
            Return 500
        End Get
    End Property

    Public ReadOnly Property MinHeight() As Integer
        Get
            On Error GoTo L0
            Return iWizMinHeight
L0:
            Return 500
        End Get
    End Property

    Public WriteOnly Property LabelHelp() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ' An ampersand in the text marks the button's access key, as in the fallback labels.
            cmdHelp.Text = Value
            Exit Property
L0:
            cmdHelp.Text = "&Help"
        End Set
    End Property

    Public WriteOnly Property LabelCancel() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            cmdCancel.Text = Value
            Exit Property
L0:
            cmdCancel.Text = "&Cancel"
        End Set
    End Property

    Public WriteOnly Property LabelBack() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            cmdBack.Text = Value
            Exit Property
L0:
            cmdBack.Text = "&Back"
        End Set
    End Property

    Public WriteOnly Property LabelNext() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            cmdNext.Text = Value
            Exit Property
L0:
            cmdNext.Text = "&Next"
        End Set
    End Property

    Public WriteOnly Property LabelFinish() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            cmdFinish.Text = Value
            Exit Property
L0:
            cmdFinish.Text = "&Finish"
        End Set
    End Property

    Public WriteOnly Property ToolTipHelp() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ' Sets the hover text of the button through the shared ToolTip1 component.
            ToolTip1.SetToolTip(cmdHelp, Value)
            Exit Property
L0:
            ToolTip1.SetToolTip(cmdHelp, "Help")
        End Set
    End Property

    Public WriteOnly Property ToolTipCancel() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ToolTip1.SetToolTip(cmdCancel, Value)
            Exit Property
L0:
            ToolTip1.SetToolTip(cmdCancel, "Cancel")
        End Set
    End Property

    Public WriteOnly Property ToolTipBack() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ToolTip1.SetToolTip(cmdBack, Value)
            Exit Property
L0:
            ToolTip1.SetToolTip(cmdBack, "Back")
        End Set
    End Property

    Public WriteOnly Property ToolTipNext() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ToolTip1.SetToolTip(cmdNext, Value)
            Exit Property
L0:
            ToolTip1.SetToolTip(cmdNext, "Next")
        End Set
    End Property

    Public WriteOnly Property ToolTipFinish() As String
        Set(ByVal Value As String)
            On Error GoTo L0
            ToolTip1.SetToolTip(cmdFinish, Value)
            Exit Property
L0:
            ToolTip1.SetToolTip(cmdFinish, "Finish")
        End Set
    End Property

    ''' <summary>
    ''' These setters change Enabled directly, but UpdateControls resets Back, Next and Finish after
    ''' each navigation, and EnableUI resets all buttons.
    ''' </summary>
    Public WriteOnly Property EnableHelp() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo L0
            cmdHelp.Enabled = Value
            Exit Property
L0:
            cmdFinish.Enabled = True
        End Set
    End Property

    Public WriteOnly Property EnableCancel() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo L0
            cmdCancel.Enabled = Value
            Exit Property
L0:
            cmdFinish.Enabled = True
        End Set
    End Property

    Public WriteOnly Property EnableBack() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo L0
            cmdBack.Enabled = Value
            Exit Property
L0:
            cmdFinish.Enabled = True
        End Set
    End Property

    Public WriteOnly Property EnableNext() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo L0
            cmdNext.Enabled = Value
            Exit Property
L0:
            cmdFinish.Enabled = True
        End Set
    End Property

    Public WriteOnly Property EnableFinish() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo L0
            cmdFinish.Enabled = Value
            Exit Property
L0:
            cmdFinish.Enabled = True
        End Set
    End Property

    Public Property Font() As Object
        Get
            On Error GoTo L0
            ' Reports the Help button's font, or Nothing if it cannot be read.
            Return cmdHelp.Font
L0:
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Detaches the hosted step and releases references; items are removed from the last index down
    ''' so each remaining index stays valid.
    ''' </summary>
    Private Sub UserControl_Terminate()
        On Error Resume Next
        Dim l As Int16
        Detach()
        m_pCurrentStep = Nothing
        For l = m_colHistory.Count To 1 Step -1
            m_colHistory.Remove(l)
        Next
        m_colHistory = Nothing
        m_pWizManager = Nothing
    End Sub
#End Region

#Region "Attach and Detach"
    Private Sub Attach()
        On Error GoTo L0
        ' The step's Control is added to this control and placed at picStepAttach's location; its
        ' size is not changed.
        Me.Controls.Add(m_pCurrentStep.Control)
        m_pCurrentStep.Control.Location = picStepAttach.Location
        Exit Sub
L0:
        ShowMessage("Error during initialize of step! " + CStr(Err.Number) + " " + Err.Description, "Error")
    End Sub

    Private Sub Detach()
        ' Does nothing when there is no current step or it has no Control, so it can run before
        ' FirstStep.
        If Not m_pCurrentStep Is Nothing Then
            If Not m_pCurrentStep.Control Is Nothing Then
                Me.Controls.Remove(m_pCurrentStep.Control)
            End If
        End If
    End Sub
#End Region

#Region "Exposed Methods"
    ''' <summary>
    ''' Always uses the Information icon, whatever the title says.
    ''' </summary>
    Public Sub ShowMessage(ByRef strMessage As String, Optional ByRef strTitle As String = "Wizard")
        MsgBox(strMessage, MsgBoxStyle.Information, strTitle)
    End Sub

    ''' <summary>
    ''' Starts the wizard: the step becomes history item 1, so Back is disabled. Buttons are updated
    ''' before the step is activated and attached.
    ''' </summary>
    Public Sub FirstStep(ByRef pStep As IEWzStep)
        On Error GoTo L0
        If CheckWizManager() Then
            m_pCurrentStep = pStep
            m_colHistory.Add(m_pCurrentStep)
            UpdateControls()
            pStep.Activate(True, m_pWizManager)
            Attach()
        End If
        Exit Sub
L0:
        ShowMessage("Error during initialize of first step. (" + Err.Description + ")", "Critical error")
    End Sub

    Private Sub UpdateControls()
        On Error Resume Next
        ' A count of 1 means the current step is the first one.
        If m_colHistory.Count = 1 Then
            cmdBack.Enabled = False
        Else
            cmdBack.Enabled = True
        End If
        ' Next and Finish are mutually exclusive. Example: CanFinish True gives Next disabled and
        ' Finish enabled. With no current step, both lines fail and are skipped, leaving the
        ' buttons unchanged.
        cmdNext.Enabled = OppBool(m_pCurrentStep.CanFinish)
        cmdFinish.Enabled = m_pCurrentStep.CanFinish
    End Sub

    ''' <summary>
    ''' Returns the logical negation of the argument.
    ''' </summary>
    Private Function OppBool(ByRef blnValue As Boolean) As Boolean
        If blnValue Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Enable False disables the step and every button; AllowCancel keeps Cancel usable. Example:
    ''' False, True leaves only Cancel enabled and focused. Enable True enables all buttons
    ''' regardless of history or CanFinish, until the next navigation calls UpdateControls.
    ''' </summary>
    Public Sub EnableUI(ByRef Enable As Boolean, ByRef AllowCancel As Boolean)

        If Not m_pCurrentStep Is Nothing Then
            ' Only the step is checked for Nothing; its Control is used directly.
            m_pCurrentStep.Control.Enabled = Enable
        End If
        cmdHelp.Enabled = Enable
        cmdCancel.Enabled = Enable Or AllowCancel
        cmdBack.Enabled = Enable
        cmdNext.Enabled = Enable
        cmdFinish.Enabled = Enable
        If Not Enable And AllowCancel Then cmdCancel.Focus()

    End Sub

    ''' <summary>
    ''' Runs the same path as clicking Help, but only while the Help button is enabled.
    ''' </summary>
    Public Sub TriggerHelp()
        If cmdHelp.Enabled Then
            cmdHelp_Click(cmdHelp, New System.EventArgs)
        End If
    End Sub

#End Region

#Region "Private Functions"
    Private Function CheckWizManager() As Boolean
        ' Shows the message and returns False so callers skip their work when no manager is set.
        If m_pWizManager Is Nothing Then
            ShowMessage("The Wizard Manager Is Nothing! Use the WizStepManager property to set the reference. (IEWzStepManager)", "Information")
            Return False
        Else
            Return True
        End If
    End Function
#End Region

End Class
