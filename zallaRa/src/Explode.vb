' Map tool that replaces a source-geography area with its child census units at the spot the user
' clicks. OnClick, run when the tool is picked, caches the plan's source-geography layer and
' census table name. A left mouse press then converts the click to map coordinates, and
' ExplodeFeature finds the area under that point and asks PlanGeography to insert its children.
' The edits are then saved through the extension. The tool is enabled only while the extension is
' valid and in its editing state.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.SystemUI
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports pelvaVan
Imports esriDistGenPlan
Imports elneVo

<ProgId("Explode_NET.Explode")> _
Public Class Explode
    Implements ITool, ICommand

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    Private m_pBitmap As Bitmap
    ''' <summary>
    ''' Native bitmap handle, made from m_pBitmap on the first request and reused after that.
    ''' </summary>
    Private m_hBitmap As IntPtr
    Private m_pCursor As Icon
    ''' <summary>
    ''' Set in OnClick; ExplodeFeature queries this layer, so OnClick has to run before the first
    ''' press on the map.
    ''' </summary>
    Private m_pSourceGeography As IFeatureLayer
    ''' <summary>
    ''' Prefix for the joined field names; for a table named T, ExplodeFeature reads "T.SUM_LEVEL"
    ''' and "T.SG_ID".
    ''' </summary>
    Private m_sCensusGeogTable As String
    Private m_pMouseCursor As IMouseCursor

    Public Sub New()
        MyBase.New()
        ' Loads the bitmap, cursor and mouse-cursor helper when the tool is created, so Bitmap and
        ' Cursor can be answered at once.
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.bmp118
        m_pCursor = My.Resources.cur101
        m_pMouseCursor = New MouseCursorClass
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pBitmap = Nothing
        m_pCursor = Nothing
        m_pSourceGeography = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub


    ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
            If m_hBitmap = IntPtr.Zero Then
                ' GetHbitmap makes a new native bitmap on each call, so it is called once and the
                ' handle is kept in m_hBitmap.
                m_hBitmap = m_pBitmap.GetHbitmap()
            End If
            ICommand_Bitmap = m_hBitmap.ToInt32()


        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "Explode"
        End Get
    End Property


    ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property


    ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property


    ''' <summary>
    ''' Available only while the extension is valid and its edit state is esriDxStateEditing.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim bHaveState As Boolean
            bHaveState = False
            If Not m_pDxExtension Is Nothing Then
                If m_pDxExtension.IsValid() = True Then
                    Dim pDxEdit As IDxEdit
                    pDxEdit = m_pDxExtension
                    If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                        bHaveState = True
                    Else
                        bHaveState = False
                    End If
                End If
            End If
            ICommand_Enabled = bHaveState
        End Get
    End Property


    ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1033
        End Get
    End Property


    ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property


    ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            ICommand_Message = "Explode into smaller census area"
        End Get
    End Property


    ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            ICommand_Name = "Explode"
        End Get
    End Property


    ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "Explode"
        End Get
    End Property


    ReadOnly Property ITool_Cursor() As Integer Implements ITool.Cursor
        Get
            ITool_Cursor = m_pCursor.Handle.ToInt32()

        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        Dim pPlan As IPlan
        Dim pPlanProps As IPlanProperties

        ' Reads the plan afresh each time the tool is picked, so switching plans and then
        ' re-picking the tool retargets it.
        pPlan = m_pDxExtension.Plan
        m_pSourceGeography = pPlan.SourceGeography
        pPlanProps = pPlan
        m_sCensusGeogTable = pPlanProps.CensusGeogTable

        pPlan = Nothing
        pPlanProps = Nothing
    End Sub


    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)

    End Sub


    Private Function ITool_Deactivate() As Boolean Implements ITool.Deactivate
        Return True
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
        On Error GoTo ErrorHandler

        Dim pPoint As IPoint
        Dim pMxApplication As IMxApplication

        ' Only the left button, value 1, starts an explode; other buttons do nothing.
        If (Button = 1) Then
            m_pMouseCursor.SetCursor(2)

            pMxApplication = m_pApp
            ' The press position is shifted 16 pixels left and up before conversion; for example,
            ' a press at (100, 80) is looked up at (84, 64).
            pPoint = pMxApplication.Display.DisplayTransformation.ToMapPoint(x - 16, y - 16)

            ' ExplodeFeature handles its own errors, so the save below runs even when the lookup
            ' or insert failed.
            ExplodeFeature(pPoint)
            Dim pDxEdit As IDxEdit
            pDxEdit = UtilityFunctions.GetPlanProperties(pMxApplication)
            pDxEdit.SaveEdits(True)
            pDxEdit = Nothing
            m_pMouseCursor.SetCursor(0)
        End If

        GoTo CleanUp
' An error raised here skips the remaining steps, shows the message tagged with the method name,
' and then falls through to the cleanup.
ErrorHandler:
        MsgBox(Err.Description & " ITool_OnMouseDown")
CleanUp:
        'release everything
        pPoint = Nothing
        pMxApplication = Nothing
    End Sub


    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseMove

    End Sub


    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseUp

    End Sub


    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ITool.Refresh

    End Sub

    Private Sub ExplodeFeature(ByRef pPoint As IPoint)
        On Error GoTo ErrorHandler

        Dim pSFilter As ISpatialFilter
        pSFilter = New SpatialFilterClass
        pSFilter.Geometry = pPoint
        pSFilter.GeometryField = "SHAPE"
        ' Within means the query point must lie inside a feature's shape for that feature to
        ' match.
        pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
        pSFilter.SubFields = "*"

        Dim pDisplayTable As IDisplayTable
        ' Searching through the layer's display table makes the joined census-table fields,
        ' qualified by table name, available on each feature.
        pDisplayTable = m_pSourceGeography

        Dim pFCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim sSumLevel As String
        Dim sIDNumber As String

        pSFilter.SubFields = "*"

        pFCursor = pDisplayTable.SearchDisplayTable(pSFilter, False)
        pFeat = pFCursor.NextFeature

        Dim pPlanGeography As PlanGeography

        pPlanGeography = New PlanGeography

        ' Only the first matching feature is used; a press outside every feature changes nothing
        ' and refreshes nothing.
        If Not pFeat Is Nothing Then
            sSumLevel = pFeat.Value(pFeat.Fields.FindField(m_sCensusGeogTable & ".SUM_LEVEL"))
            sIDNumber = pFeat.Value(pFeat.Fields.FindField(m_sCensusGeogTable & ".SG_ID"))

            ' Both values must be present. A non-numeric value makes CInt raise an error, and a
            ' missing field makes FindField return -1; either way control goes to the handler
            ' below.
            If sSumLevel <> "" And sIDNumber <> "" Then
                Dim i As Integer
                i = pPlanGeography.InsertChildFeatures(CInt(sSumLevel), CInt(sIDNumber))
                pPlanGeography = Nothing
            End If
            ' Redraws only the geography phase of the source layer, inside the envelope of the
            ' clicked feature.
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, m_pSourceGeography, pFeat.Shape.Envelope)
        End If
        GoTo CleanUp

ErrorHandler:
        ' The message is shown here and the method returns normally, so the caller goes on to
        ' save.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Explode")
CleanUp:
        'release everything
        If Not pFCursor Is Nothing Then
            ' The feature cursor is released in every path, including after an error.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)
        End If
        pFCursor = Nothing
        pSFilter = Nothing
        pDisplayTable = Nothing
        pFeat = Nothing

    End Sub

End Class
