' Implements ArcMap's default selection tool for the plan's source geography. A left mouse-down
' anchors a NewEnvelopeFeedback at the pointer's map position, and mouse moves stretch it. On left
' mouse-up the tool stops the feedback and calls SelectFeatures with the envelope, or with the
' anchor point when the envelope is empty, passing the Shift state through; Update follows. The
' anchor, feedback, envelope and m_bInUse flag are shared across these handlers and are cleared
' after each mouse-up. OnCreate caches the application, its document and the extension that
' Enabled and the mouse handlers rely on.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports esriDistGenPlan
Imports pelvaVan

<Guid("10EB4FC9-30E9-4124-823B-43F6D2272292")> Public Class SelectDefault
    Implements ICommand
    Implements ITool
    'This COM class, "SelectDefault," 
    '   should be used to make default (left-mouse down/ mouse drag / left-mouse up) 
    '   selections of features from a layer specified in the current plan.
    '
    'In order to do this, the class:
    '         defines an IEnvelope
    ' Feedback       Envelope
    '          when mouse up occurs,
    '            obtains the selected features
    '          when process is complete, nullifies Envelope
    '          and Feedback Envelope

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in ArcMap's commands component category so it can be listed and created
    ''' as a command.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "Member variables"
    Private m_pApp As IApplication
    ''' <summary>
    ''' Document cached in OnCreate. The mouse handlers use its active view to convert screen pixels
    ''' into map points.
    ''' </summary>
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    Private m_pBitmap As Bitmap
    Private m_hBitmap As IntPtr
    ''' <summary>
    ''' True between a left mouse-down and the following left mouse-up. Mouse moves update the
    ''' rectangle only while it is set.
    ''' </summary>
    Private m_bInUse As Boolean
    ''' <summary>
    ''' Rubber-band rectangle, newly created on every left mouse-down.
    ''' </summary>
    Private m_pEnvFeedback As INewEnvelopeFeedback
    ''' <summary>
    ''' Envelope returned by stopping the feedback on mouse-up.
    ''' </summary>
    Private m_pSelection As IEnvelope
    ''' <summary>
    ''' Map point of the mouse-down. It is the selection shape when the envelope is empty.
    ''' </summary>
    Private m_pAnchor As IPoint
    Private m_pMouseCursor As IMouseCursor
    Private m_pCursor As Cursor
#End Region

#Region "Class Constructor and Deconstructors"
    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.bmp103
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
        m_pMouseCursor = New MouseCursor
        UtilityFunctions.SetAppHome()
        m_pCursor = New Cursor(Me.GetType(), "Cursor_selectDefault.cur")
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pCursor = Nothing
        m_pBitmap = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
#End Region

#Region "ICommand implementations"
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' Creates the handle only once; later calls return the same handle.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap()
            Return m_hBitmap.ToInt32()
        End Get
    End Property
    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Default Selection"
        End Get
    End Property
    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property
    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Any exception in the checks jumps to L0, which reports the tool as disabled instead
            ' of throwing.
            On Error GoTo L0
            Dim pConfig As IExtensionConfig
            Dim pEdit As IDxEdit

            ICommand_Enabled = False
            If Not m_pDxExtension Is Nothing Then
                pConfig = CType(m_pDxExtension, IExtensionConfig)
                If pConfig.State = esriExtensionState.esriESEnabled Then
                    pEdit = CType(m_pDxExtension, IDxEdit)
                    If m_pDxExtension.IsValid Then 'we have a valid extension
                        If pEdit.EditState = esriDxEditState.esriDxStateEditing Then 'we are in an edit session
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If
            GoTo Done
L0:
            ICommand_Enabled = False
Done:
            pConfig = Nothing 'should release the object
            pEdit = Nothing
        End Get
    End Property
    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Const ID As Integer = 1021
            ICommand_HelpContextID = ID
        End Get
    End Property
    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property
    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Select Source Geography features"
        End Get
    End Property
    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Default Selection"
        End Get
    End Property
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub
    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, IApplication)
        ' The document is read once at creation and cached; later handlers use this cached
        ' instance.
        m_pMxDoc = CType(m_pApp.Document, IMxDocument)
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub
    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Const sTOOLTIP As String = "Select features"
            ICommand_Tooltip = sTOOLTIP
        End Get
    End Property
#End Region

#Region "ITool implementations"
    ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            ITool_Cursor = m_pCursor.Handle.ToInt32()
        End Get
    End Property
    ''' <summary>
    ''' Always allows deactivation and does not clear the drag state.
    ''' </summary>
    Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ITool_Deactivate = True
    End Function
    Function ITool_OnContextMenu(ByVal x As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
    End Function
    Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
    End Sub
    Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
    End Sub
    Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    End Sub
    ''' <summary>
    ''' Unlike the circle tool, there is no in-use check here. Each left press replaces any earlier
    ''' feedback and anchor, so a new press restarts the rectangle.
    ''' </summary>
    Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        Try
            If Button = 1 Then 'left mouse button
                m_bInUse = True
                Dim pMxApp As IMxApplication
                pMxApp = CType(m_pApp, IMxApplication)
                m_pEnvFeedback = New NewEnvelopeFeedback
                m_pEnvFeedback.Display = m_pMxDoc.ActiveView.ScreenDisplay
                ' Converts the device coordinates of the press into map coordinates through the
                ' current display transformation.
                m_pAnchor = m_pMxDoc.ActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)
                m_pEnvFeedback.Start(m_pAnchor)

            End If
        Catch ex As Exception
            ' If setup fails, the flag is cleared so mouse moves stop driving the feedback, and
            ' the anchor is dropped.
            m_bInUse = False
            m_pAnchor = Nothing
        End Try
    End Sub
    Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        Try
            ' Moves are applied only during a drag that has a feedback. Exceptions are swallowed
            ' so one failed move does not end the drag.
            If m_bInUse And Not m_pEnvFeedback Is Nothing Then
                m_pEnvFeedback.MoveTo(m_pMxDoc.ActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y))
            End If
        Catch ex As Exception
        End Try
    End Sub
    Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        Try
            Dim t1 As Integer = Environment.TickCount
            If Button = 1 Then 'left mouse button
                m_pMouseCursor.SetCursor(2)
                If Not m_pEnvFeedback Is Nothing Then
                    ' Stopping the feedback removes the rectangle from the display and returns the
                    ' envelope between the anchor and the last moved-to point.
                    m_pSelection = m_pEnvFeedback.Stop
                End If
                If Not m_pSelection Is Nothing Then
                    Dim bEmpty As Boolean
                    bEmpty = m_pSelection.IsEmpty
                    ' An empty envelope means no area was enclosed, so the anchor point alone is
                    ' used as the selection shape instead.
                    If bEmpty Then
                        ' The Shift modifier state is passed on unchanged to SelectFeatures.
                        SelectFeatures(m_pApp, m_pAnchor, m_pDxExtension.Plan.SourceGeography, Shift)
                    Else
                        SelectFeatures(m_pApp, m_pSelection, m_pDxExtension.Plan.SourceGeography, Shift)
                    End If
                End If
                Update(m_pApp)
                m_pMouseCursor.SetCursor(0)
                m_bInUse = False
            End If
            Dim t2 As Integer = Environment.TickCount
            ' Runs after every mouse-up, whatever the button, so each drag starts from cleared
            ' state. The in-use flag, however, is reset only for the left button.
            m_pAnchor = Nothing
            m_pSelection = Nothing
            m_pEnvFeedback = Nothing

        Catch ex As Exception
            ' On failure the cursor is set back to state 0, all drag state is cleared, and the
            ' exception message is shown.
            m_pMouseCursor.SetCursor(0)
            m_bInUse = False
            m_pAnchor = Nothing
            m_pSelection = Nothing
            m_pEnvFeedback = Nothing
            MsgBox(ex.Message)
        End Try
    End Sub
    Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        Const cSUBNAME As String = "ITool_Refresh"
    End Sub
#End Region

End Class 'SelectDefault
