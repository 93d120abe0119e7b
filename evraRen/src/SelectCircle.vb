' Implements an ArcMap tool that selects source-geography features intersecting a circle drawn
' with the mouse. A left mouse-down records the centre in map coordinates and starts a
' NewCircleFeedback. Mouse moves stretch that feedback, and a double-click stops it, builds a
' simplified circular polygon from the arc's radius and passes it to SelectFeatures for the plan's
' source geography, followed by Update. The m_bInUse flag links these handlers: mouse-down sets
' it, and double-click or Deactivate clear it along with the centre and feedback. While it is set,
' further mouse-downs are ignored.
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
Imports esriDistGenUM
Imports esriDistGenPlan
Imports pelvaVan

<Guid("A064B5E5-CB0B-4634-B5DB-18372A2F3FF0")> Public Class SelectCircle
    Implements ICommand
    Implements ITool
    'This COM class, "SelectCircle" 
    '   should be used to make selections of source geography
    '   that intersect with a circle drawn on the map
    '   using the mouse: left-mouse down, drag to size the circle, then double-click
    '
    'In order to do this, the class:
    '        uses the left mouse button to set the center of the circle
    '         and the mouse movement to delimit the radius of the circle
    '        obtains a circularArc object when a double-click is detected,
    '        then uses spatial selection to select SourceGeoFeatures in the current plan
    '           whose Shapes intersect the circle

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in ArcMap's commands component category so the application can list and
    ''' create it as a command.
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
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Map-coordinate centre captured on the starting left mouse-down; Nothing when no circle is in
    ''' progress.
    ''' </summary>
    Private m_pCenter As IPoint
    ''' <summary>
    ''' Latest pointer position in map coordinates, updated on each mouse move during a drag.
    ''' </summary>
    Private m_pEndPoint As IPoint
    ''' <summary>
    ''' Rubber-band circle drawn while dragging. It is created on mouse-down only when Nothing, and
    ''' it is cleared after each double-click or deactivation.
    ''' </summary>
    Private m_pCircleFeedback As INewCircleFeedback
    ''' <summary>
    ''' Arc returned when the feedback is stopped; only its radius is used to build the selection
    ''' polygon.
    ''' </summary>
    Private m_pCircularArc As ICircularArc
    Private m_pBitmap As Bitmap
    Private m_pCursor As Cursor
    Private dRadius As Double
    ''' <summary>
    ''' True from the starting left mouse-down until the double-click or deactivation that ends the
    ''' circle.
    ''' </summary>
    Private m_bInUse As Boolean
    Private m_pMouseCursor As IMouseCursor
    ''' <summary>
    ''' Bitmap handle created on the first Bitmap request and reused on later requests.
    ''' </summary>
    Private m_hBitmap As IntPtr
#End Region

#Region "Class Constructor and Deconstructors"
    Private Sub Class_Initialize_Renamed()
        m_bInUse = False
        ' Makes the colour of the top-left pixel transparent everywhere in the toolbar image.
        m_pBitmap = My.Resources.bmp102
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
        m_pMouseCursor = New MouseCursor
        UtilityFunctions.SetAppHome()
        ' Loads the cursor from a resource embedded alongside this type, by name.
        m_pCursor = New Cursor(Me.GetType(), "Cursor_selectCircle.cur")
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pBitmap = Nothing
        m_pDxExtension = Nothing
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
            ICommand_Bitmap = m_hBitmap.ToInt32()
        End Get
    End Property
    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Circle Selection"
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
            ' Any exception raised during the checks jumps to L0, so a failure reports the tool as
            ' disabled instead of throwing.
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
            pEdit = Nothing
            pConfig = Nothing 'should release the object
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
            ICommand_HelpFile = g_sHELPFILE
        End Get
    End Property
    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Select Source Geography features that intersect the circle"
        End Get
    End Property
    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Circle Selection"
        End Get
    End Property
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

    End Sub
    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, IApplication)
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub
    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Select by Circle"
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
    ''' When a circle is in progress, this stops the feedback and clears the centre, end point and
    ''' flag, so the next activation starts clean. Returning True lets the tool be deactivated.
    ''' </summary>
    Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        If m_bInUse Then
            m_pCenter = Nothing
            m_pEndPoint = Nothing
            m_pCircleFeedback.Stop()
            m_pCircleFeedback = Nothing
            m_bInUse = False
        End If
        ITool_Deactivate = True
    End Function
    Function ITool_OnContextMenu(ByVal x As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu

    End Function
    Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        On Error GoTo L0
        Dim pSegCol As ISegmentCollection
        Dim pMxApp As IMxApplication
        Dim pTopoOp As ITopologicalOperator
        If m_bInUse = True Then
            m_pMouseCursor.SetCursor(2)
            ' Stopping the feedback removes the rubber-band drawing and yields the arc whose
            ' radius gives the circle's size.
            m_pCircularArc = m_pCircleFeedback.Stop
            pSegCol = New Polygon
            ' Fills the polygon with a full circle around the stored centre. For example, centre
            ' (100, 200) with radius 50 covers x from 50 to 150 and y from 150 to 250.
            pSegCol.SetCircle(m_pCenter, m_pCircularArc.Radius)
            'Simplify the polygon
            pTopoOp = CType(pSegCol, ITopologicalOperator)
            ' Simplify makes the polygon topologically correct before it is used as the
            ' spatial-selection shape.
            pTopoOp.Simplify()
            SelectFeatures(m_pApp, pSegCol, m_pDxExtension.Plan.SourceGeography)
            pSegCol = Nothing
            pTopoOp = Nothing
            Update(m_pApp)
            m_pMouseCursor.SetCursor(0)
            m_bInUse = False
        End If
        GoTo Ending
' On any error the flag is cleared, so the next left mouse-down starts a new circle, and the user
' is told the selection failed.
L0:
        m_bInUse = False 'reset the flag, initiate new drag
        m_pMouseCursor.SetCursor(0)
        MsgBox("Error in circle selection", MsgBoxStyle.OkOnly)
' Both paths reach this cleanup. Clearing the feedback matters because OnMouseDown creates a new
' feedback only when this field is Nothing.
Ending:
        m_pCircularArc = Nothing
        m_pCircleFeedback = Nothing
        m_pEndPoint = Nothing
        m_pCenter = Nothing
        pSegCol = Nothing
        pTopoOp = Nothing

    End Sub
    Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
    End Sub
    Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    End Sub
    ''' <summary>
    ''' Acts only for the left button (1) and only when no circle is in progress, so a mouse-down in
    ''' the middle of a drag does not move the centre.
    ''' </summary>
    Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        Try

            Dim pActiveView As IActiveView
            Dim pMxDoc As IMxDocument
            If m_bInUse = False Then
                If Button = 1 Then 'left mouse button
                    pMxDoc = CType(m_pApp.Document, IMxDocument)
                    pActiveView = pMxDoc.ActiveView
                    'Capture the center point of the circle (mouse down)
                    m_pCenter = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)

                    ' Initialize the CircleFeedback object
                    If m_pCircleFeedback Is Nothing Then
                        m_pCircleFeedback = New NewCircleFeedback
                        m_pCircleFeedback.Display = pActiveView.ScreenDisplay
                        m_pCircleFeedback.Start(m_pCenter)

                    End If
                    ' The flag is set only after the centre and feedback are ready. A failure
                    ' earlier in this handler goes to the Catch, which clears the partial state,
                    ' and the tool stays idle.
                    m_bInUse = True
                End If
            End If
            pActiveView = Nothing
            pMxDoc = Nothing
        Catch ex As Exception
            m_pCircleFeedback = Nothing
            m_pCenter = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless a circle is in progress. Each move converts the pointer to map
    ''' coordinates and resizes the feedback circle to reach it.
    ''' </summary>
    Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        Dim pActiveView As IActiveView
        Dim pMxDoc As IMxDocument
        If m_bInUse = True Then
            'Capture the active view from the current map
            pMxDoc = CType(m_pApp.Document, IMxDocument)
            pActiveView = pMxDoc.ActiveView
            'Only perform any action if a circle has been started
            If Not m_pCenter Is Nothing Then
                'Capture the current point
                m_pEndPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)
                'Move the feedback object to the moving point
                m_pCircleFeedback.MoveTo(m_pEndPoint)
            End If
        End If
        pActiveView = Nothing
        pMxDoc = Nothing

    End Sub
    Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
    End Sub
    Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        Const cSUBNAME As String = "ITool_Refresh"
    End Sub
#End Region
    ''' <summary>
    ''' Returns the distance from the centre to the last pointer position as the length of a line
    ''' between them. For example, (0, 0) to (3, 4) gives 5. On error it shows a message and returns
    ''' the default of 0.
    ''' </summary>
    Private Overloads Function CalculateRadius() As Double
        On Error GoTo L0

        Dim pLine As ILine
        Dim dRadius As Double

        pLine = New ESRI.ArcGIS.Geometry.Line
        pLine.PutCoords(m_pCenter, m_pEndPoint)
        dRadius = pLine.Length 'calculate& return the length of the line
        CalculateRadius = dRadius
        GoTo Ending
L0:
        MsgBox("Error in CalculateRadius", MsgBoxStyle.OkOnly)
Ending:
        pLine = Nothing
    End Function 'CalculateRadius for circle

End Class 'SelectCircle
