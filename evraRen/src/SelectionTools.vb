' Provides two ArcMap sketch tools and one dialog command that select source geography features
' for the districting plan. SelectLine and SelectPolygon share one state machine: a left click
' starts a rubber-band feedback on the screen display and sets m_bInUse, later clicks add
' vertices, and mouse moves drag the loose end. A double click stops the sketch, simplifies the
' shape, hands it to SelectFeatures on the plan's source geography layer, then calls Update to
' refresh statistics. OnCreate must run first, because the other handlers read the application,
' document and extension it stores. SelectLocation instead opens frmSpatQuery as a modal dialog.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports pelvaVan
Imports esriDistGenPlan


''' <summary>
''' Line sketch tool: every unlocked source geography feature that the finished polyline intersects
''' is selected.
''' </summary>
<ComVisible(True), Guid("FF029147-D66B-40c6-A8F5-B1BF68F07872")> Public Class SelectLine
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub Reg(ByVal regKey As String)

        'Required for ArcGIS Component Category Registrar support
        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub Unreg(ByVal regKey As String)

        'Required for ArcGIS Component Category Registrar support
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Host application, its document and the districting extension, all captured in OnCreate and
    ''' read by Enabled and the mouse handlers.
    ''' </summary>
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Filled from GetPlanProperties, which returns an IDxProperties. Option Strict Off turns the
    ''' assignment into a runtime interface cast, and the field is Nothing when the extension lookup
    ''' yields Nothing.
    ''' </summary>
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Live rubber-band sketch: created on the first left click and released in OnDblClick, in
    ''' Deactivate or on the OnMouseMove error path.
    ''' </summary>
    Private m_pLineFeedback As INewLineFeedback
    ''' <summary>
    ''' True from the first left click until the double click, an error, or deactivation.
    ''' While it is True, m_pLineFeedback is expected to hold the sketch.
    ''' </summary>
    Private m_bInUse As Boolean

    ' Icon To Display In The Toolbar
    Private m_pBitmap As Bitmap
    ''' <summary>
    ''' GDI handle for m_pBitmap, created lazily by ICommand_Bitmap and then reused, so repeated
    ''' requests do not make new handles.
    ''' </summary>
    Private m_hBitmap As IntPtr
    ''' <summary>
    ''' Loaded in the constructor from an embedded .cur resource. The Cursor(Type, String)
    ''' constructor looks the name up in the type's namespace, so renaming the file or moving the
    ''' class stops it loading. ITool_Cursor hands its handle to ArcMap.
    ''' </summary>
    Private m_pCursor As Cursor
    ''' <summary>
    ''' Switches the application cursor while a selection query runs and sets it back to 0
    ''' afterwards.
    ''' </summary>
    Private m_pMouseCursor As IMouseCursor

    Private Sub Class_Initialize_Renamed()

        m_bInUse = False
        m_pBitmap = My.Resources.Resources.bmp104
        ' Treats the top-left pixel's color as the background, so every pixel of that color
        ' becomes transparent in the toolbar image.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))

        m_pMouseCursor = New ESRI.ArcGIS.Framework.MouseCursor

        ' Reads the ini file so that g_sHelpFile is set before ArcMap asks for ICommand_HelpFile.
        Call SetAppHome()


        '2016-07-01 Replace icon resource with cursor resource
        m_pCursor = New Cursor(Me.GetType(), "Cursor_selectLine.cur")

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        '10/14/2003: garbage collection
        m_pMouseCursor = Nothing
        m_pCursor = Nothing

        m_pBitmap = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing

    End Sub
    ''' <summary>
    ''' Runs the reference cleanup when the garbage collector finalizes the object.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

#Region "Overriden Class Methods"

    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

            ' The handle is made on the first request; later requests return the same value.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            ICommand_Bitmap = m_hBitmap.ToInt32

        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get


            ICommand_Caption = "Line Selection"

        End Get
    End Property

    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get


            ICommand_Category = "Districting Tools"

        End Get
    End Property

    ''' <summary>
    ''' Empty getter, so this returns False.
    ''' </summary>
    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get


        End Get
    End Property

    ''' <summary>
    ''' True only when the extension exists, its state is enabled, it reports IsValid, and its edit
    ''' state is editing. The checks are nested so each cast runs only after the earlier checks
    ''' pass. Any COM error during the checks also yields False.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            On Error GoTo gotError

            Dim pDxEdit As IDxEdit
            Dim pExtConfig As IExtensionConfig

            ICommand_Enabled = False

            If Not m_pDxExtension Is Nothing Then
                pExtConfig = m_pDxExtension
                If pExtConfig.State = esriExtensionState.esriESEnabled Then
                    pDxEdit = m_pDxExtension
                    If m_pDxExtension.IsValid = True Then
                        If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If

            GoTo exitRoutine

gotError:
            ICommand_Enabled = False

exitRoutine:
            pDxEdit = Nothing
            pExtConfig = Nothing

        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get


            ICommand_HelpContextID = 1021

        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get


            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get


            ICommand_Message = "Select Source Geography features that intersect the line"


        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get


            ICommand_Name = "Line Selection"

        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get


            ICommand_Tooltip = "Select by line"

        End Get
    End Property

    ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get


            ITool_Cursor = m_pCursor.Handle.ToInt32

        End Get
    End Property

    ''' <summary>
    ''' Nothing happens on click; once ArcMap makes this the active tool, the ITool mouse events
    ''' drive the sketch.
    ''' </summary>
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick


    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' hook is the ArcMap application; the document and the districting extension are cached
        ' here because they are read on every Enabled and mouse call.
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

    ''' <summary>
    ''' Stops an open sketch so its rubber band is not left behind when another tool takes over.
    ''' Returning True lets ArcMap switch tools.
    ''' </summary>
    Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate

        If m_bInUse = True Then
            Call m_pLineFeedback.Stop()
            m_pLineFeedback = Nothing
            m_bInUse = False
        End If

        ITool_Deactivate = True

    End Function

    Function ITool_OnContextMenu(ByVal x As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu


    End Function

    Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        On Error GoTo gotError

        Dim pGeometry As IGeometry
        Dim pTopoOp As ITopologicalOperator

        If m_bInUse = True Then

            ' The cursor stays switched for the length of the query and is restored to 0 on both
            ' the success path and the error path.
            m_pMouseCursor.SetCursor(2)

            ' Stop ends the rubber band and returns the sketched polyline in map units, since
            ' every vertex went through ToMapPoint.
            pGeometry = m_pLineFeedback.Stop()
            pTopoOp = pGeometry
            ' Simplify runs before the spatial query so that a self-crossing sketch, or one with
            ' repeated vertices, becomes a valid shape for the intersects test.
            Call pTopoOp.Simplify()

            ' SelectFeatures records in m_bSelection whether anything is selected, and Update then
            ' reads that flag, so the two calls must stay in this order.
            Call SelectFeatures(m_pApp, pGeometry, m_pDxExtension.Plan.SourceGeography)

            Call Update(m_pApp)

            m_pMouseCursor.SetCursor(0)

            ' Only after a completed selection does the tool go back to waiting for a new first
            ' click.
            m_bInUse = False

        End If

        GoTo exitSub

' The sketch is abandoned, and the next left click starts a new line.
gotError:
        m_bInUse = False
        m_pMouseCursor.SetCursor(0)
        MsgBox("Error in line selection", MsgBoxStyle.OkOnly)

exitSub:
        ' Runs on both paths, so the next left click builds a new feedback object.
        m_pLineFeedback = Nothing
        pGeometry = Nothing
        pTopoOp = Nothing

    End Sub

    Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown


    End Sub

    Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp


    End Sub

    Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        ' An error here jumps to cleanup and leaves m_bInUse and the sketch as they were.
        On Error GoTo gotError

        Dim pActiveView As IActiveView
        Dim pPoint As IPoint
        pActiveView = m_pMxDoc.ActiveView
        ' Screen pixels are converted to map coordinates so that the sketch and the later query
        ' share the map's coordinate system.
        pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)

        If m_bInUse = False Then

            ' Only the left button (1) can start a sketch. Once a sketch is open, a press of any
            ' button adds a vertex; for example, a right click after two left clicks adds a third
            ' vertex.
            If Button = 1 Then
                m_pLineFeedback = New NewLineFeedback
                m_pLineFeedback.Display = pActiveView.ScreenDisplay
                m_pLineFeedback.Start(pPoint)
                m_bInUse = True
            End If

        Else

            m_pLineFeedback.AddPoint(pPoint)

        End If

        GoTo exitSub

gotError:

exitSub:
        pPoint = Nothing
        pActiveView = Nothing

    End Sub

    ''' <summary>
    ''' Drags the loose end of the sketch to the pointer; nothing happens while no sketch is open. A
    ''' failure drops the sketch and resets m_bInUse, so the next left click starts over.
    ''' </summary>
    Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        Try

            Dim pActiveView As IActiveView
            Dim pPoint As IPoint

            pActiveView = m_pMxDoc.ActiveView
            pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)

            If m_bInUse = True Then

                m_pLineFeedback.MoveTo(pPoint)

            End If

            pPoint = Nothing
            pActiveView = Nothing

        Catch ex As Exception
            m_pLineFeedback = Nothing
            m_bInUse = False
        End Try

    End Sub

    Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp


    End Sub


    Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh


    End Sub

#End Region
End Class

''' <summary>
''' Same workflow as SelectLine but with a polygon rubber band. The polygon's interior, not only its
''' outline, takes part in the intersects test.
''' </summary>
<ComVisible(True), Guid("46AA3220-6ACC-4372-9F2A-9B8AF4288A40")> Public Class SelectPolygon
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub Reg(ByVal regKey As String)

        'Required for ArcGIS Component Category Registrar support
        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub Unreg(ByVal regKey As String)

        'Required for ArcGIS Component Category Registrar support
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Live polygon sketch; Stop closes the ring and returns the polygon.
    ''' </summary>
    Private m_pPolygonFeedback As INewPolygonFeedback
    ''' <summary>
    ''' True while a polygon sketch is open; it follows the same lifecycle as the flag in
    ''' SelectLine.
    ''' </summary>
    Private m_bInUse As Boolean

    ' Icon To Display In The Toolbar
    Private m_pBitmap As Bitmap
    Private m_hBitmap As IntPtr
    Private m_pCursor As Cursor
    Private m_pMouseCursor As IMouseCursor

    Private Sub Class_Initialize_Renamed()

        m_bInUse = False

        m_pBitmap = My.Resources.Resources.bmp101
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))


        m_pMouseCursor = New ESRI.ArcGIS.Framework.MouseCursor

        Call SetAppHome()

        '2016-07-01 Replace icon resource with cursor resource
        m_pCursor = New Cursor(Me.GetType(), "Cursor_selectPolygon.cur")

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        '10/14/2003: garbage collection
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

#Region "Overriden Class Methods"
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get


            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            ICommand_Bitmap = m_hBitmap.ToInt32

        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get


            ICommand_Caption = "Polygon Selection"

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
            On Error GoTo gotError

            Dim pDxEdit As IDxEdit
            Dim pExtConfig As IExtensionConfig

            ICommand_Enabled = False

            If Not m_pDxExtension Is Nothing Then
                pExtConfig = m_pDxExtension
                If pExtConfig.State = esriExtensionState.esriESEnabled Then
                    pDxEdit = m_pDxExtension
                    If m_pDxExtension.IsValid = True Then
                        If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                            ICommand_Enabled = True
                        End If
                    End If
                End If
            End If

            GoTo exitRoutine

gotError:
            ICommand_Enabled = False

exitRoutine:
            pDxEdit = Nothing
            pExtConfig = Nothing

        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get


            ICommand_HelpContextID = 1021

        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get


            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get


            ICommand_Message = "Select Source Geography features that intersect the polygon"


        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get


            ICommand_Name = "Polygon Selection"

        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get


            ICommand_Tooltip = "Select by Polygon"

        End Get
    End Property

    ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get


            ITool_Cursor = m_pCursor.Handle.ToInt32

        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick


    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

    Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate

        If m_bInUse = True Then
            ' Checks for a missing feedback object before calling Stop, so a flag left True
            ' without a sketch still deactivates cleanly.
            If Not m_pPolygonFeedback Is Nothing Then Call m_pPolygonFeedback.Stop()
            m_pPolygonFeedback = Nothing
            m_bInUse = False
        End If

        ITool_Deactivate = True

    End Function

    Function ITool_OnContextMenu(ByVal x As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu


    End Function

    Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        On Error GoTo gotError

        Dim pGeometry As IGeometry
        Dim pTopoOp As ITopologicalOperator

        If m_bInUse = True Then

            m_pMouseCursor.SetCursor(2)

            pGeometry = m_pPolygonFeedback.Stop()
            pTopoOp = pGeometry
            ' Simplify corrects ring orientation and self-intersections in a freehand polygon so
            ' that the intersects query gets a valid shape.
            pTopoOp.Simplify()

            Call SelectFeatures(m_pApp, pGeometry, m_pDxExtension.Plan.SourceGeography)

            Call Update(m_pApp)

            m_pMouseCursor.SetCursor(0)

            m_bInUse = False

        End If

        GoTo exitSub

' The sketch is abandoned, and the next left click starts a new polygon.
gotError:
        m_bInUse = False
        m_pMouseCursor.SetCursor(0)
        MsgBox("Error in polygon selection", MsgBoxStyle.OkOnly)

exitSub:
        m_pPolygonFeedback = Nothing
        pGeometry = Nothing
        pTopoOp = Nothing

    End Sub

    Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown


    End Sub

    Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp


    End Sub

    Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        ' Unlike SelectLine, a failure here abandons the current sketch and clears m_bInUse.
        Try

            Dim pActiveView As IActiveView
            Dim pPoint As IPoint
            pActiveView = m_pMxDoc.ActiveView
            pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)

            If m_bInUse = False Then

                If Button = 1 Then
                    m_pPolygonFeedback = New NewPolygonFeedback
                    m_pPolygonFeedback.Display = pActiveView.ScreenDisplay
                    m_pPolygonFeedback.Start(pPoint)
                    m_bInUse = True
                End If

            Else

                m_pPolygonFeedback.AddPoint(pPoint)

            End If

            pPoint = Nothing
            pActiveView = Nothing

        Catch ex As Exception
            m_pPolygonFeedback = Nothing
            m_bInUse = False
        End Try

    End Sub

    Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        On Error GoTo gotError

        Dim pActiveView As IActiveView
        Dim pPoint As IPoint

        pActiveView = m_pMxDoc.ActiveView
        pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, Y)

        ' Both the flag and the object are checked, so a flag without a sketch is skipped instead
        ' of raising.
        If m_bInUse = True And Not m_pPolygonFeedback Is Nothing Then

            m_pPolygonFeedback.MoveTo(pPoint)

        End If

        GoTo exitSub

' Errors while dragging are ignored, and the sketch stays open.
gotError:

exitSub:
        pPoint = Nothing
        pActiveView = Nothing

    End Sub

    Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp


    End Sub

    Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh


    End Sub

#End Region

End Class

''' <summary>
''' Command that opens the spatial query dialog. It supplies no toolbar image or tooltip, and the
''' ComVisible(False) attribute keeps it hidden from COM.
''' </summary>
<ComVisible(False), ProgId("SelectLocation_NET.SelectLocation")> _
Public Class SelectLocation
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Holds the dialog only while OnClick is showing it.
    ''' </summary>
    Private m_frmLocation As frmSpatQuery

    Private Sub Class_Initialize_Renamed()

        Call SetAppHome()

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        m_frmLocation = Nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing

    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

    #Region "ICommand implementation ----------------------------------------------------------"

    ''' <summary>
    ''' Empty getter, so this returns 0 and no image is supplied.
    ''' </summary>
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get


        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get


            ICommand_Caption = "Select by Location"

        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get


            ICommand_Category = "Districting Tools"

        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get


        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get


            Dim bResult As Boolean
            Dim pDxEdit As IDxEdit

            bResult = False

            ' Without the extension, the command stays disabled.
            If m_pDxExtension Is Nothing Then Return False

            pDxEdit = m_pDxExtension

            ' Unlike the sketch tools, this does not check the extension's enabled state. And
            ' evaluates both operands, so EditState is read even when IsValid is False.
            If m_pDxExtension.IsValid = True And pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then

                bResult = True

            End If

            ICommand_Enabled = bResult

            pDxEdit = Nothing

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get


            ICommand_HelpContextID = 1021

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get


            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get


            ICommand_Message = "Select Source Geography by location of non-census features"

        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get


            '10/17/03 - name change
            ICommand_Name = "Spatial Selection"

        End Get
    End Property

    ''' <summary>
    ''' Empty getter, so this returns Nothing.
    ''' </summary>
    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get


        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Relies on OnCreate having found the extension. When IsValid is False, the click does
        ' nothing.
        If m_pDxExtension.IsValid = True Then
            m_frmLocation = New frmSpatQuery
            ' The dialog receives the application and the extension before ShowDialog, so it has
            ' them from the moment it opens.
            call m_frmLocation.SetApplication(m_pApp, m_pDxExtension)
            ' ShowDialog blocks until the user closes the dialog. The form is then closed and
            ' disposed, and each click creates a new one.
            m_frmLocation.ShowDialog()
            m_frmLocation.Close()
            m_frmLocation.Dispose()
            m_frmLocation = Nothing
        End If
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        m_pApp = hook
        ' The same runtime cast from IDxProperties to IDxExtension as in the sketch tools; the
        ' result is Nothing when the extension is not found.
        m_pDxExtension = GetPlanProperties(m_pApp)

    End Sub

#End Region

End Class
