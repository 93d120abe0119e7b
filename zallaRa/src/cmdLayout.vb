' Implements an ArcMap toolbar command that lays out a districting plan page with a bold title,
' the main data frame, a table frame showing the plan statistics table, and a chart picture.
' OnCreate caches the application, document and extension. Enabled reads that cached extension,
' while OnClick fetches the extension, plan properties and workspace again before building.
' OnClick switches to layout view and scans the graphics container for elements tagged with the
' name constants. It then rebuilds each part, reusing the envelope of any tagged element it found
' and placing new parts at fixed page coordinates, with the chart read from a bitmap by
' GetChartImage.
Imports PublishToArcGISOnlineUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports pelvaVan
Imports esriDistGenPlan
Imports elneVo

<ProgId("cmdLayout_NET.cmdLayout"), Guid("E97F94DF-12DF-4423-AD0B-541C1288B6C3")> _
Public Class cmdLayout
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Global Variables"
    ''' <summary>
    ''' The icon is loaded in the constructor, and m_hBitmap caches the GDI handle made from it the
    ''' first time one is requested.
    ''' </summary>
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As IntPtr
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Set in OnCreate and replaced on each click. The plan properties and feature workspace are
    ''' filled only in OnClick.
    ''' </summary>
    Private m_pDxExtension As IDxExtension
    Private m_pPlanProps As IPlanProperties
    Private m_pFeatureWS As IFeatureWorkspace
    ''' <summary>
    ''' These names are written into IElementProperties.Name so a later click finds the elements
    ''' this command created and replaces them instead of adding duplicates. MAP_ELEMENT_NAME must
    ''' also match the existing data frame.
    ''' </summary>
    Const TITLE_ELEMENT_NAME As String = "DX_PLAN_TITLE"
    Const MAP_ELEMENT_NAME As String = "Layers"
    Const TABLE_ELEMENT_NAME As String = "DX_PLANSTATS_ELEMENT"
    Const CHART_ELEMENT_NAME As String = "DX_PLANCHART_ELEMENT"
#End Region
#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "Constructor and Terminator"
    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.LayoutChange16
        ' The colour of the top-left pixel becomes transparent, so the icon background shows the
        ' toolbar behind it.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pApp = Nothing
        m_pMxDoc = Nothing
        m_pDxExtension = Nothing
    End Sub
#End Region
#Region "ICommand Implementations"
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' The handle is made once and reused on every later read, then returned as the Integer
            ' that ICommand.Bitmap expects.
            If m_hBitmap = IntPtr.Zero Then
                m_hBitmap = m_pBitmap.GetHbitmap
            End If
            Return m_hBitmap.ToInt32
        End Get
    End Property
    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Plan Layout"
        End Get
    End Property
    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pDimEdit As IDxEdit
            Dim pExtensionConfig As IExtensionConfig
            ' Returns True only when the extension found at OnCreate exists, its extension state
            ' is enabled and it reports IsValid. Any failed check leaves the result False.
            ICommand_Enabled = False
            If (Not m_pDxExtension Is Nothing) Then
                pExtensionConfig = CType(m_pDxExtension, IExtensionConfig)
                If pExtensionConfig.State = esriExtensionState.esriESEnabled Then
                    pDimEdit = CType(m_pDxExtension, IDxEdit)
                    If m_pDxExtension.IsValid Then
                        ICommand_Enabled = True
                    End If
                End If
            End If
            pExtensionConfig = Nothing
            pDimEdit = Nothing
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1004
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property
    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Create plan Layout."
        End Get
    End Property
    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "DxLayout"
        End Get
    End Property
    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Plan Layout"
        End Get
    End Property
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        'set the active view to be pagelayout view.
        m_pMxDoc.ActiveView = CType(m_pMxDoc.PageLayout, IActiveView)

        ' These are fetched again on each click so the plan and workspace match the extension's
        ' current state rather than its state at OnCreate.
        m_pDxExtension = CType(UtilityFunctions.GetPlanProperties(m_pApp), IDxExtension)
        m_pPlanProps = CType(m_pDxExtension.Plan, IPlanProperties)
        m_pFeatureWS = CType(m_pDxExtension.Workspace, IFeatureWorkspace)

        Dim pAV As IActiveView
        Dim pGC As IGraphicsContainer
        Dim pTab As ITable
        Dim pTabFrame As ITableFrame
        Dim bHasTitle As Boolean, bHasTable As Boolean, bHasChart As Boolean
        Dim pTitleElement As IElement = Nothing
        Dim pText As ITextElement = Nothing
        Dim pMapElement As IElement = Nothing
        Dim pTableElement As IElement = Nothing
        Dim pChartElement As IElement = Nothing
        Dim pElement As IElement
        Dim pTextSym As ITextSymbol
        Dim pEPrps As IElementProperties
        Dim pEPrps2 As IElementProperties
        Dim titleEnv As IEnvelope = Nothing
        Dim tableEnv As IEnvelope
        Dim chartEnv As IEnvelope = Nothing
        Dim sTitleString As String = ""
        ' These are fixed page positions. xPos and Width8 are the left and right x values shared
        ' by new elements. titleY places the title, and titleY - 0.5 gives 10.0 for the portrait
        ' map frame.
        Dim xPos As Double = 0.5
        Const titleY As Double = 10.5
        Dim Width8 As Double = 8.0

        Dim pPageLayout As IPageLayout
        pPageLayout = m_pMxDoc.PageLayout
        If TypeOf m_pMxDoc.ActiveView Is IPageLayout Then
            pGC = CType(m_pMxDoc.ActiveView, IGraphicsContainer)
            pGC.Reset()
            pElement = pGC.Next
            ' The loop makes one pass over every element, and a later element with the same name
            ' overwrites an earlier match. An element carrying the title name is cast to
            ' ITextElement, so the cast throws if it is not a text element.
            Do Until pElement Is Nothing
                pEPrps2 = CType(pElement, IElementProperties)

                ' The data frame is matched by both name and element type, so a non-frame element
                ' called "Layers" is ignored.
                If pEPrps2.Name = MAP_ELEMENT_NAME And pEPrps2.Type = "Data Frame" Then
                    pMapElement = pElement
                ElseIf pEPrps2.Name = TITLE_ELEMENT_NAME Then
                    pText = CType(pElement, ITextElement)
                    sTitleString = pText.Text
                    titleEnv = pElement.Geometry.Envelope
                ElseIf pEPrps2.Name = TABLE_ELEMENT_NAME Then
                    pTableElement = pElement
                    tableEnv = pTableElement.Geometry.Envelope
                ElseIf pEPrps2.Name = CHART_ELEMENT_NAME Then
                    pChartElement = pElement
                    chartEnv = pChartElement.Geometry.Envelope
                End If
                pElement = pGC.Next
            Loop

            ' Presence is judged by whether a tagged element was found. bHasTitle checks pText,
            ' which is set only in the title branch of the scan.
            bHasTitle = Not (pText Is Nothing)
            bHasTable = Not (pTableElement Is Nothing)
            bHasChart = Not (pChartElement Is Nothing)

            ' When no tagged title exists, a new one is built from the plan name and placed at the
            ' fixed title envelope.
            If bHasTitle = False Then
                'Create a new title.
                'Add Text
                pText = New TextElementClass
                pTitleElement = CType(pText, IElement)

                '2. Define it's name
                'need to put title to top center of the page,
                'page size: 11" x 8.5 inches. map frame 8 x10.5
                Dim pEnvelope As IEnvelope
                pEnvelope = New Envelope
                pEnvelope.PutCoords(xPos, titleY, Width8, 10)
                pTitleElement.Geometry = pEnvelope

                'Assign Text to Text feature
                Dim pTxSym As stdole.IFontDisp
                pTxSym = New stdole.StdFont
                pTxSym.Bold = True
                pTxSym.Size = 18
                pTxSym.Name = "Arial"
                pTextSym = New TextSymbolClass
                pTextSym.Font = pTxSym
                pText.Symbol = pTextSym
                pText.Text = m_pPlanProps.PlanName

                'Assign a name so that it can be found again
                pEPrps = CType(pText, IElementProperties)
                ' Tagging the new element lets the next click take the Else branch and replace
                ' this title rather than add a second one.
                pEPrps.Name = TITLE_ELEMENT_NAME
                pGC.AddElement(CType(pText, IElement), 0)
            Else
                ' An existing title is removed and recreated with the same text and envelope.
                ' Edits to its wording and position therefore survive, while its font is reset to
                ' Arial 18 bold.
                pGC.DeleteElement(CType(pText, IElement))

                'Create a new title.
                'Add Text
                pText = New TextElementClass
                pTitleElement = CType(pText, IElement)

                pTitleElement.Geometry = titleEnv

                'Assign Text to Text feature
                Dim pTxSym As stdole.IFontDisp
                pTxSym = New stdole.StdFont
                pTxSym.Bold = True
                pTxSym.Size = 18
                pTxSym.Name = "Arial"
                pTextSym = New TextSymbolClass
                pTextSym.Font = pTxSym
                pText.Symbol = pTextSym
                pText.Text = sTitleString

                'Assign a name so that it can be found again
                pEPrps = CType(pText, IElementProperties)
                pEPrps.Name = TITLE_ELEMENT_NAME
                pGC.AddElement(CType(pText, IElement), 0)
            End If

            ' Only a data frame that was found is moved. If none was found, no map frame is
            ' created.
            If pMapElement IsNot Nothing Then
                Dim mapEnv As IEnvelope
                mapEnv = New Envelope

                ' Orientation 1 is portrait and 2 is landscape. Any other value leaves mapEnv as a
                ' new, empty envelope.
                If pPageLayout.Page.Orientation = 1 Then
                    mapEnv.PutCoords(xPos, titleY - 0.5, Width8, 4.0)
                ElseIf pPageLayout.Page.Orientation = 2 Then
                    mapEnv.PutCoords(0.5, 10.0, 8.0, 4.0)
                End If

                pMapElement.Geometry = mapEnv
                pEPrps = CType(pMapElement, IElementProperties)
                pEPrps.Name = MAP_ELEMENT_NAME
                ' UpdateElement tells the container that the geometry changed, so the frame
                ' redraws in its new place.
                pGC.UpdateElement(pMapElement)
            End If

            If bHasTable = False Then
                'add a table to the map layout.
                pTab = m_pFeatureWS.OpenTable(m_pPlanProps.PlanStatsTable)

                pTabFrame = New ESRI.ArcGIS.EditorExt.TableFrameClass
                pTabFrame.Table = pTab
                pTableElement = CType(pTabFrame, IElement)
                ' Display starts at column 1 and row 0, so the table's first column is not shown.
                pTabFrame.StartCol = 1
                pTabFrame.StartRow = 0

                Dim pEnvelope As IEnvelope
                pEnvelope = New Envelope

                If pPageLayout.Page.Orientation = 1 Then
                    pEnvelope.PutCoords(xPos, 2.0, Width8, 4.0)
                ElseIf pPageLayout.Page.Orientation = 2 Then
                    pEnvelope.PutCoords(0.5, 4.0, 8.0, 5)
                End If

                ' The view rectangle is sized from the envelope with CInt rounding. For example,
                ' portrait coordinates (0.5, 2.0, 8.0, 4.0) give a width of 7.5 and a height of 2,
                ' so right = 8 and bottom = 2.
                Dim rect As tagRECT
                rect.top = 0
                rect.left = 0
                rect.right = CInt(pEnvelope.Width)
                rect.bottom = CInt(pEnvelope.Height)

                With CType(pTabFrame.TableView, ESRI.ArcGIS.GeoDatabaseUI.ITableView2)
                    .Table = pTab
                    .Show(0, rect, True)
                End With
                pTableElement.Geometry = pEnvelope
                pEPrps = CType(pTableElement, IElementProperties)
                pEPrps.Name = TABLE_ELEMENT_NAME

                pGC.AddElement(pTableElement, 1)
            Else
                ' An existing table frame is replaced by a new one built on the same table and the
                ' old envelope, so it shows the statistics table's current rows.
                pGC.DeleteElement(pTableElement)
                tableEnv = pTableElement.Geometry.Envelope

                'add a table to the map layout.
                pTab = m_pFeatureWS.OpenTable(m_pPlanProps.PlanStatsTable)

                pTabFrame = New ESRI.ArcGIS.EditorExt.TableFrameClass
                pTabFrame.Table = pTab
                pTableElement = CType(pTabFrame, IElement)
                pTabFrame.StartCol = 1
                pTabFrame.StartRow = 0

                With CType(pTabFrame.TableView, ESRI.ArcGIS.GeoDatabaseUI.ITableView2)
                    Dim rect As tagRECT
                    rect.top = 0
                    rect.left = 0
                    rect.right = CInt(tableEnv.Width)
                    rect.bottom = CInt(tableEnv.Height)

                    .Table = pTab
                    .Show(0, rect, True)
                End With
                pTableElement.Geometry = tableEnv
                pEPrps = CType(pTableElement, IElementProperties)
                pEPrps.Name = TABLE_ELEMENT_NAME

                pGC.AddElement(pTableElement, 0)
            End If
            ' A chart with no tagged element is placed at a fixed band, using the same coordinates
            ' for both orientations.
            If bHasChart = False Then
                ' add a chart to the map layout.
                pChartElement = GetChartImage()
                Dim pEnv As IEnvelope
                pEnv = New Envelope

                If pPageLayout.Page.Orientation = 1 Then
                    pEnv.PutCoords(xPos, 1.0, Width8, 3.0)
                ElseIf pPageLayout.Page.Orientation = 2 Then
                    pEnv.PutCoords(xPos, 1.0, Width8, 3.0)
                End If

                pChartElement.Geometry = pEnv
                pEPrps = CType(pChartElement, IElementProperties)
                pEPrps.Name = CHART_ELEMENT_NAME

                pGC.AddElement(pChartElement, 2)
            Else
                ' add a chart to the map layout.
                pGC.DeleteElement(pChartElement)
                pChartElement = GetChartImage()

                pChartElement.Geometry = chartEnv
                pEPrps = CType(pChartElement, IElementProperties)
                pEPrps.Name = CHART_ELEMENT_NAME

                pGC.AddElement(pChartElement, 1)
            End If
            pAV = m_pMxDoc.ActiveView
            ' Only the graphics phase of the container is redrawn, and UpdateContents then
            ' refreshes the table of contents.
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, pGC, Nothing)
            m_pMxDoc.UpdateContents()
        End If
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is the ArcMap application. The document and extension are cached here for
        ' Enabled and OnClick.
        m_pApp = CType(hook, IApplication)
        m_pMxDoc = CType(m_pApp.Document, IMxDocument)
        m_pDxExtension = CType(UtilityFunctions.GetPlanProperties(m_pApp), IDxExtension)
    End Sub
#End Region

    ''' <summary>
    ''' Builds a picture element from chart.bmp in the user's temp folder, read through a raster
    ''' picture loader when the method is called. The file is not written here, and the caller sets
    ''' the element's geometry and name.
    ''' </summary>
    Private Function GetChartImage() As IElement

        Dim pRasterPic As IRasterPicture
        pRasterPic = New BasicRasterPicture

        Dim pOlePic As IOlePictureElement
        Dim filename As String
        pOlePic = New BmpPictureElement

        filename = System.IO.Path.GetTempPath() & "chart.bmp"

        pOlePic.ImportPicture(CType(pRasterPic.LoadPicture(filename), stdole.IPictureDisp))

        GetChartImage = CType(pOlePic, IElement)
    End Function
End Class
