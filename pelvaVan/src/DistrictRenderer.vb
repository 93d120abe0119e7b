' A COM-visible ArcGIS feature renderer that draws the district polygons of a plan. Each polygon
' is filled with the symbol of the legend class matched to the feature's district ID value, or
' with one shared symbol when the symbology type is single color. CreateLegend builds two legend
' groups: one class per district, plus a single "All Districts" class. Its colors come from the
' plan's saved color XML when present, otherwise from numbered style-gallery fill symbols, and
' newly chosen colors are written back to the plan properties. Update rebuilds the active group's
' symbols from the current symbology and fill types, so set those and run CreateLegend first. Draw
' takes the current plan from the districting extension on every call, and the legend groups and
' display settings are persisted through IPersistVariant.
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports System.Xml
Imports System.Runtime.InteropServices

''' <summary>
''' COM identity of the renderer. The Guid here is the same value IPersistVariant.ID returns, which
''' lets a saved document recreate this class.
''' </summary>
<Guid("5FB46290-CC35-4CAD-8C84-DC9760236CF9"), ClassInterface(ClassInterfaceType.None)><ComVisible(True)><ProgId("DistrictRenderer_NET.DistrictRenderer")>
Public Class DistrictRenderer
    Implements IFeatureRenderer
    Implements ILegendInfo
    Implements IPersistVariant
    Implements IPlanRenderer

    ''' <summary>
    ''' Legend group with one class per district, in district index order; used for every symbology
    ''' type except single color.
    ''' </summary>
    Private m_pLegendGroup As ILegendGroup
    ''' <summary>
    ''' Legend group holding one "All Districts" class at index 0, used when the symbology type is
    ''' single color.
    ''' </summary>
    Private m_pSingleColorGroup As ILegendGroup
    ''' <summary>
    ''' Preset colors filled from style-gallery fill symbols with numeric names below 13, and cycled
    ''' through for districts that have no saved color.
    ''' </summary>
    Private m_pColors As IPresetColorRamp
    Private m_pSingleColor As IRgbColor
    Private m_pUnassignedColor As IRgbColor
    ''' <summary>
    ''' District count cached when Plan is set and persisted with the renderer; legend building and
    ''' drawing read the count from the plan itself.
    ''' </summary>
    Private m_iNumberDistricts As Integer
    Private m_sCategory As String
    Private m_bDisplayLabels As Boolean

    ''' <summary>
    ''' Plan being rendered; in ArcMap, Draw replaces it with the extension's current plan on every
    ''' call.
    ''' </summary>
    Private m_pPlan As IPlan
    Private m_pPlanInExt As IPlan
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pDxExtension As IDxExtension
    Private m_iSymbologyType As Integer 'Unclassed/Classed/Single Color
    Private m_iFillType As Integer 'Border/Fill/Both

    Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DistrictingExtension\DistrictRenderer.cls"


    ''' <summary>
    ''' Finds the running application through AppRef and, only inside ArcMap, the districting
    ''' extension and its plan. It then creates the color objects and both legend groups, with
    ''' labels on and category "District". If any step throws, a message box is shown and fields not
    ''' yet assigned stay Nothing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Dim pAppObject As Object

        Try
            pAppObject = CreateObject("esriFramework.AppRef")
            m_pApp = CType(pAppObject, ESRI.ArcGIS.Framework.IApplication)

            If TypeOf m_pApp Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
                If Not m_pDxExtension Is Nothing Then '6/29
                    m_pPlan = m_pDxExtension.Plan
                End If
            End If

            m_pColors = New PresetColorRampClass
            m_pSingleColor = New RgbColorClass
            m_pUnassignedColor = New RgbColorClass
            m_pLegendGroup = New LegendGroupClass
            m_pLegendGroup.Editable = False
            m_pLegendGroup.Heading = "Districts"
            m_pSingleColorGroup = New LegendGroupClass
            m_pSingleColorGroup.Editable = False
            m_pSingleColorGroup.Heading = "Districts"
            m_bDisplayLabels = True
            m_sCategory = "District"

        Catch ex As Exception
            MsgBox("Error in Class_Initialize. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Initialize Renderer")
        End Try
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pApp = Nothing
        m_pPlan = Nothing
        m_pLegendGroup = Nothing
        m_pSingleColorGroup = Nothing
        m_pColors = Nothing
        m_pSingleColor = Nothing
        m_pUnassignedColor = Nothing
        m_pDxExtension = Nothing

    End Sub


    ''' <summary>
    ''' Setting the plan also caches its district count, so assigning Nothing throws here.
    ''' </summary>
    Private Property Plan() As IPlan Implements IPlanRenderer.Plan
        Set(ByVal value As IPlan)
            m_pPlan = value
            m_iNumberDistricts = m_pPlan.Districts.DistrictCount
        End Set
        Get
            Return m_pPlan
        End Get
    End Property

    ''' <summary>
    ''' Style-gallery category passed to PlanSymbology.GetFillColors when CreateLegend collects
    ''' preset colors.
    ''' </summary>
    Private Property Category() As String Implements IPlanRenderer.Category
        Set(ByVal value As String)
            m_sCategory = value
        End Set
        Get
            Return m_sCategory
        End Get
    End Property

    ''' <summary>
    ''' Fill mode passed, together with the symbology type, to PlanSymbology.GetDistrictSymbol in
    ''' Update.
    ''' </summary>
    Private Property FillType() As Integer Implements IPlanRenderer.FillType
        Set(ByVal value As Integer)
            m_iFillType = value
        End Set
        Get
            Return m_iFillType
        End Get
    End Property

    ''' <summary>
    ''' Labels are drawn only when this is True and the host is a catalog application rather than
    ''' ArcMap.
    ''' </summary>
    Private WriteOnly Property DisplayLabels() As Boolean Implements IPlanRenderer.DisplayLabels
        Set(ByVal value As Boolean)
            m_bDisplayLabels = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded feature IDs are accepted but not stored, so Draw renders every feature the cursor
    ''' returns.
    ''' </summary>
    Private WriteOnly Property IFeatureRenderer_ExclusionSet() As IFeatureIDSet Implements IFeatureRenderer.ExclusionSet
        Set(ByVal value As IFeatureIDSet)

        End Set
    End Property

    ''' <summary>
    ''' Only the geography phase is requested, so the framework calls Draw for that phase.
    ''' </summary>
    Private ReadOnly Property IFeatureRenderer_RenderPhase(ByVal drawPhase As esriDrawPhase) As Boolean Implements IFeatureRenderer.RenderPhase
        Get
            If drawPhase = esriDrawPhase.esriDPGeography Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the same label text symbol from PlanSymbology for any feature, whatever its
    ''' district.
    ''' </summary>
    Private ReadOnly Property IFeatureRenderer_SymbolByFeature(ByVal Feature As IFeature) As ISymbol Implements IFeatureRenderer.SymbolByFeature
        Get
            Dim pPlanSymbology As PlanSymbology
            Dim pTxtSym As ITextSymbol

            pPlanSymbology = New PlanSymbology
            pTxtSym = pPlanSymbology.GetLabelSymbol()
            IFeatureRenderer_SymbolByFeature = pTxtSym
            pPlanSymbology = Nothing
            pTxtSym = Nothing
        End Get
    End Property

    ''' <summary>
    ''' Index is ignored because LegendGroupCount is 1; which group is returned depends only on the
    ''' symbology type.
    ''' </summary>
    Private ReadOnly Property ILegendInfoSymbol(ByVal Index As Integer) As ILegendGroup Implements ILegendInfo.LegendGroup
        Get
            Dim pLegendGroup As ILegendGroup

            If m_iSymbologyType = SYMBOLOGY_SINGLECOLOR Then
                pLegendGroup = m_pSingleColorGroup
            Else
                pLegendGroup = m_pLegendGroup
            End If
            ILegendInfoSymbol = pLegendGroup
            pLegendGroup = Nothing
        End Get
    End Property

    Private ReadOnly Property ILegendInfo_LegendGroupCount() As Integer Implements ILegendInfo.LegendGroupCount
        Get
            Return 1
        End Get
    End Property

    Private ReadOnly Property ILegendInfoSymbolSource() As ILegendItem Implements ILegendInfo.LegendItem
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Selects the legend group that Draw, Update and the legend use, compared against the
    ''' SYMBOLOGY_ constants.
    ''' </summary>
    Private Property PlanSymbolType() As Integer Implements IPlanRenderer.SymbologyType
        Set(ByVal value As Integer)
            m_iSymbologyType = value
        End Set
        Get
            Return m_iSymbologyType
        End Get
    End Property

    ''' <summary>
    ''' Symbols are not graduated; the setter discards its value.
    ''' </summary>
    Private Property ILegendInfoSymbolsAreGraduated() As Boolean Implements ILegendInfo.SymbolsAreGraduated
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Builds a UID from this class's Guid attribute in braced string form, matching the Guid
    ''' declared on the class.
    ''' </summary>
    Private ReadOnly Property IPersistVariantID() As UID Implements IPersistVariant.ID
        Get
            Dim pUid As UID
            pUid = New UIDClass
            pUid.Value = GetType(DistrictRenderer).GUID.ToString("b")
            IPersistVariantID = pUid
            pUid = Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads seven values in exactly the order Save writes them; changing one order without the
    ''' other loads values into the wrong fields. The plan, colors and application are not restored
    ''' here.
    ''' </summary>
    Private Sub IPersistVariantLoad(ByVal Stream As IVariantStream) Implements IPersistVariant.Load
        m_pLegendGroup = Stream.Read
        m_pSingleColorGroup = Stream.Read
        m_iNumberDistricts = Stream.Read()
        m_iSymbologyType = Stream.Read()
        m_iFillType = Stream.Read()
        m_sCategory = Stream.Read
        m_bDisplayLabels = Stream.Read
    End Sub

    Private Sub IPersistVariantSave(ByVal Stream As IVariantStream) Implements IPersistVariant.Save
        Stream.Write(m_pLegendGroup)
        Stream.Write(m_pSingleColorGroup)
        Stream.Write(m_iNumberDistricts)
        Stream.Write(m_iSymbologyType)
        Stream.Write(m_iFillType)
        Stream.Write(m_sCategory)
        Stream.Write(m_bDisplayLabels)
    End Sub

    Private Sub IPlanRenderer_CreateLegend() Implements IPlanRenderer.CreateLegend
        CreateLegend()
    End Sub

    ''' <summary>
    ''' Fills both legend groups from the current plan. In ArcMap it needs the extension and its
    ''' plan properties, and returns without change when either is missing. Saved colors are used
    ''' where present; otherwise preset colors are chosen and recorded in new XML documents.
    ''' </summary>
    Private Sub CreateLegend()

        Dim pFillSymbol As IFillSymbol
        Dim pLegendClass As ILegendClass
        Dim pPlanSymbology As PlanSymbology
        Dim pEnumStyleGalleryItem As IEnumStyleGalleryItem
        Dim pStyleGalleryItem As IStyleGalleryItem
        Dim iColorIndex As Integer
        Dim pDXML As XmlDocument ' Stores the symbol colors
        Dim pSDXML As XmlDocument 'Stores the single color
        Dim pPlanProperties As IPlanProperties
        Dim pPlan As IPlan 'added 4/18/05
        Dim pRGBColor As IRgbColor

        Dim bHasColor As Boolean
        Dim bHasSingleColor As Boolean

        Try

            pPlanSymbology = New PlanSymbology
            pDXML = Nothing
            pSDXML = Nothing

            Dim iPSymType As Integer

            If TypeOf m_pApp Is IMxApplication Then

                If m_pDxExtension Is Nothing Then
                    Exit Sub
                End If

                pPlan = m_pDxExtension.Plan() 'added 4/18/05
                pPlanProperties = pPlan

                If pPlanProperties Is Nothing Then
                    Exit Sub
                Else
                    ' An empty string, or an empty root element written with or without a space,
                    ' counts as no saved colors. In that case a fresh document is started and
                    ' preset colors will be assigned.
                    If (pPlanProperties.ColorsXML = "") Or (pPlanProperties.ColorsXML = "<symbolcolors/>") Or (pPlanProperties.ColorsXML = "<symbolcolors />") Then
                        Call UtilityFunctions.InitializeColorsXMLDOC(pDXML, "symbolcolors")
                        bHasColor = False
                    Else
                        pDXML = New XmlDocument
                        pDXML.LoadXml(pPlanProperties.ColorsXML)
                        bHasColor = True
                    End If

                    ' Same test for the single-color XML, whose root element is singlecolor.
                    If (pPlanProperties.SingleColorXML = "") Or (pPlanProperties.SingleColorXML = "<singlecolor/>") Or (pPlanProperties.SingleColorXML = "<singlecolor />") Then
                        Call UtilityFunctions.InitializeColorsXMLDOC(pSDXML, "singlecolor")
                        bHasSingleColor = False
                    Else
                        pSDXML = New XmlDocument
                        pSDXML.LoadXml(pPlanProperties.SingleColorXML)
                        bHasSingleColor = True
                    End If

                    iPSymType = pPlanProperties.SymbologyType

                End If


            End If

            ' Gallery fill symbols of the category supply the colors. Items with numeric names
            ' below 13 fill that preset slot, and an item named SINGLE in any letter case becomes
            ' the single color; other items are ignored.
            pEnumStyleGalleryItem = pPlanSymbology.GetFillColors("Fill Symbols", m_sCategory)
            pStyleGalleryItem = pEnumStyleGalleryItem.Next
            If m_pColors Is Nothing Then m_pColors = New PresetColorRampClass

            Do While Not pStyleGalleryItem Is Nothing
                If TypeOf pStyleGalleryItem.Item Is IFillSymbol Then
                    pFillSymbol = pStyleGalleryItem.Item
                    If IsNumeric(pStyleGalleryItem.Name) = True Then
                        ' For example, a symbol named "7" sets preset slot 7, while one named "15"
                        ' is skipped.
                        If CInt(pStyleGalleryItem.Name) < 13 Then
                            m_pColors.PresetColor(pStyleGalleryItem.Name) = pFillSymbol.Color
                        End If
                    ElseIf UCase(pStyleGalleryItem.Name) = "SINGLE" Then
                        m_pSingleColor = pFillSymbol.Color
                    End If
                End If
                pFillSymbol = Nothing
                pStyleGalleryItem = pEnumStyleGalleryItem.Next
            Loop

            pEnumStyleGalleryItem = Nothing
            iColorIndex = 0

            Dim icnt As Integer = 0
            Dim iDistID As Integer
            Dim pNewColor As IRgbColor

            'CLASSES: iSymType <> 2
            If Not m_pLegendGroup Is Nothing Then
                ' One class per district index from 0 to DistrictCount-1; with zero districts the
                ' group is left as it was.
                For iDistID = 0 To m_pPlan.Districts.DistrictCount - 1
                    icnt = icnt + 1

                    ' When the group has no class at this district's index, a new class is
                    ' appended. Otherwise the class at the same index is reused and its symbol
                    ' and label are replaced.
                    If m_pLegendGroup.ClassCount <= iDistID Then
                        pLegendClass = New LegendClassClass
                    Else
                        pLegendClass = m_pLegendGroup.Class(iDistID)
                    End If
                    pFillSymbol = New SimpleFillSymbolClass

                    ' The preset index starts at 0 and wraps back to 1 after 12. With 15 districts
                    ' and no saved colors, districts 0 to 12 take presets 0 to 12, district 13
                    ' takes preset 1 and district 14 preset 2.
                    If iColorIndex = 13 Then iColorIndex = 1
                    ' In ArcMap a saved color for this district index wins, and if the saved XML
                    ' lacks that index the symbol keeps its default color. Without saved XML, the
                    ' preset color is used and added to the new XML under the district index.
                    If TypeOf m_pApp Is IMxApplication Then
                        'check in xml if found set symbol other wise
                        If bHasColor Then
                            pRGBColor = GetColorFromXML(pDXML, iDistID)
                            If Not pRGBColor Is Nothing Then
                                pFillSymbol.Color = GetColorFromXML(pDXML, iDistID)
                            End If
                        Else
                            pFillSymbol.Color = m_pColors.PresetColor(iColorIndex)
                            pNewColor = pFillSymbol.Color
                            Call UtilityFunctions.InsertColorNode(pDXML, iDistID, pNewColor, False)
                        End If
                    Else
                        ' Outside ArcMap colors come only from the preset ramp, and nothing is
                        ' recorded.
                        pFillSymbol.Color = m_pColors.PresetColor(iColorIndex)
                    End If

                    iColorIndex = iColorIndex + 1
                    pLegendClass.Symbol = pFillSymbol
                    ' The label is the name of the district at the same index, and Draw reuses it
                    ' as map label text.
                    pLegendClass.Label = m_pPlan.Districts.District(iDistID).Name
                    ' Only newly created classes are appended; reused classes are already in the
                    ' group and were changed in place.
                    If m_pLegendGroup.ClassCount <= iDistID Then
                        m_pLegendGroup.AddClass(pLegendClass)
                    End If

                    pFillSymbol = Nothing
                    pLegendClass = Nothing

                Next
            End If

            ''CLASS: iSymType = 2 'This is invisible but set up anyway.
            If Not m_pSingleColorGroup Is Nothing Then
                ' The single-color class uses index 0, both as its position in the group and as
                ' the id read from or written to the single-color XML.
                iDistID = 0
                If m_pSingleColorGroup.ClassCount = 0 Then
                    pLegendClass = New LegendClassClass
                Else
                    pLegendClass = m_pSingleColorGroup.Class(0)
                End If
                pFillSymbol = New SimpleFillSymbolClass
                If TypeOf m_pApp Is IMxApplication Then
                    'check in xml if found set symbol other wise 
                    If bHasSingleColor Then
                        pRGBColor = GetColorFromXML(pSDXML, iDistID)
                        If Not pRGBColor Is Nothing Then
                            pFillSymbol.Color = pRGBColor
                        End If
                    Else
                        pFillSymbol.Color = m_pSingleColor
                        pNewColor = pFillSymbol.Color
                        Call UtilityFunctions.InsertColorNode(pSDXML, iDistID, pNewColor, True)
                    End If
                Else
                    pFillSymbol.Color = m_pSingleColor
                End If

                pLegendClass.Label = "All Districts"
                pLegendClass.Symbol = pFillSymbol
                If m_pSingleColorGroup.ClassCount = 0 Then
                    m_pSingleColorGroup.AddClass(pLegendClass)
                End If

                pFillSymbol = Nothing
                pLegendClass = Nothing
            End If

            ' Only documents created during this call are written back, so existing saved colors
            ' are not replaced by presets here.
            If TypeOf m_pApp Is IMxApplication Then
                'write the xml strings to planproperties objects
                If Not bHasColor Then
                    pPlanProperties.ColorsXML = pDXML.OuterXml
                End If
                If Not bHasSingleColor Then
                    pPlanProperties.SingleColorXML = pSDXML.OuterXml
                End If
            End If

            pStyleGalleryItem = Nothing
            pEnumStyleGalleryItem = Nothing
            pFillSymbol = Nothing
            pLegendClass = Nothing
            pPlanSymbology = Nothing
            pPlan = Nothing
            pPlanProperties = Nothing
            pDXML = Nothing
            pRGBColor = Nothing

        Catch ex As Exception

            MsgBox("Error in CreateLegend. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Create Legend")

        End Try
    End Sub

    Private Function GetColorFromXML(ByRef pXML As XmlDocument, ByVal Dist_ID As Integer) As IRgbColor
        Try
            Dim pNode As XmlNode
            Dim pList As XmlNodeList
            Dim R As Integer
            Dim G As Integer
            Dim B As Integer

            'Find the node that is the district number
            pList = pXML.SelectNodes("*/color[@id='" & Dist_ID & "']")
            If pList.Count = 0 Then
                pList = pXML.SelectNodes("*/color[@id=' " & Dist_ID & "']")
            End If
            pNode = pList.Item(0)
            Dim pColor As IRgbColor
            If Not (pNode Is Nothing) Then
                ' The red, green and blue attribute strings are converted implicitly to integers.
                R = pNode.Attributes("red").Value
                G = pNode.Attributes("green").Value
                B = pNode.Attributes("blue").Value
                pColor = New RgbColorClass
                pColor.Red = R
                pColor.Green = G
                pColor.Blue = B
                GetColorFromXML = pColor
            Else
                GetColorFromXML = Nothing
            End If
            pNode = Nothing
            pList = Nothing
            pColor = Nothing

        Catch ex As Exception
            MsgBox("Error in GetColorFromXML.", MsgBoxStyle.Information, "Get Color From XML")
        End Try

    End Function

    ''' <summary>
    ''' Accepts only polygon feature classes.
    ''' </summary>
    Private Function IFeatureRenderer_CanRender(ByVal featClass As IFeatureClass, ByVal Display As IDisplay) As Boolean Implements IFeatureRenderer.CanRender
        If featClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub IFeatureRenderer_Draw(ByVal Cursor As IFeatureCursor, ByVal drawPhase As esriDrawPhase, ByVal Display As IDisplay, ByVal trackCancel As ITrackCancel) Implements IFeatureRenderer.Draw
        ' draw function handles the drawing of all features; fills each poly with its district's legend symbol

        Dim pDraw As IFeatureDraw
        Dim pFillSymbolB As ISimpleFillSymbol
        Dim pSym As ISymbol
        Dim iDisID As Integer
        Dim PICnt As Integer
        Dim pPlanSymbology As PlanSymbology
        Dim pTxtSym As ITextSymbol
        Dim pFeature As IFeature
        Dim pGeo As IPolygon
        Dim pOutLine As ILineSymbol
        Dim pSelectionEnvironment As ISelectionEnvironment
        Dim pTopOp As ITopologicalOperator
        Dim pArea As IArea
        Dim pPoint As IPoint

        Try

            ' In ArcMap the plan is refreshed from the extension before each draw, so the renderer
            ' follows whichever plan is current; without the extension nothing is drawn.
            pPlanSymbology = New PlanSymbology
            'Get the current plan from the extension.
            If TypeOf m_pApp Is IMxApplication Then
                m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
                If Not m_pDxExtension Is Nothing Then '6/29
                    m_pPlan = m_pDxExtension.Plan
                Else
                    Exit Sub
                End If

            End If
            If m_pPlan Is Nothing Then
                MsgBox("pPlan is nothing when draw")
                Exit Sub
            End If

            ' Initialize the symbol used to fill the district

            If drawPhase = esriDrawPhase.esriDPGeography Then
                If Not m_pLegendGroup Is Nothing Then
                    pTxtSym = pPlanSymbology.GetLabelSymbol()
                    pFeature = Cursor.NextFeature()
                    ' In single-color mode, one symbol from class 0 of the single-color group is
                    ' used for every feature, so that group must already hold a class.
                    If m_iSymbologyType = SYMBOLOGY_SINGLECOLOR Then 'get single color 
                        pFillSymbolB = m_pSingleColorGroup.Class(0).Symbol 'get single color
                    End If
                    Do Until pFeature Is Nothing
                        ' look up in the color lookup table using the district ID of the feature
                        ' set pFillSymbolB
                        PICnt = CInt(CStr(pFeature.Value(m_pPlan.Districts.DistrictIDField)))
                        Dim pRelOp As IRelationalOperator
                        ' The feature's district ID value is matched against each district's
                        ' number. On a match, and when the value is a valid class index, the class
                        ' at that index supplies the symbol. With no match the previous feature's
                        ' symbol stays in use. Example: ID 4, a district numbered 4 and six
                        ' classes give class 4's symbol.
                        If Not (m_iSymbologyType = SYMBOLOGY_SINGLECOLOR) Then 'not a single color but multiple colors
                            For iDisID = 0 To m_pPlan.Districts.DistrictCount - 1
                                If PICnt = m_pPlan.Districts.District(iDisID).DistrictNumber Then
                                    If PICnt < m_pLegendGroup.ClassCount Then
                                        pFillSymbolB = m_pLegendGroup.Class(PICnt).Symbol
                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                        ' draw to the map using symbol retrieved in the above code
                        pDraw = pFeature

                        pGeo = pFeature.Shape
                        If Not pGeo.IsEmpty Then
                            ' Labels are placed only in a catalog application that is not ArcMap.
                            ' The polygon is clipped to the visible envelope first, and its
                            ' centroid is used unless it falls outside the clipped shape. In that
                            ' case the label point, which lies inside the polygon, is used
                            ' instead.
                            If TypeOf m_pApp Is IGxApplication And Not TypeOf m_pApp Is IMxApplication Then
                                If m_bDisplayLabels Then
                                    pTopOp = pGeo
                                    pTopOp.Clip(Display.ClipEnvelope)
                                    pArea = pGeo
                                    pPoint = New PointClass
                                    pArea.QueryCentroid(pPoint)
                                    pRelOp = pGeo
                                    If Not (pRelOp.Contains(pPoint)) Then
                                        pPoint = Nothing
                                        pPoint = New PointClass
                                        pArea.QueryLabelPoint(pPoint)
                                    End If
                                End If
                            End If
                            Display.SetSymbol(pFillSymbolB)
                            'Draw with the symbol from the lookup table
                            Try
                                ' If drawing through the feature fails, the same geometry is drawn
                                ' directly on the display with the same symbol.
                                pDraw.Draw(esriDrawPhase.esriDPGeography, Display, pFillSymbolB, True, pGeo, esriDrawStyle.esriDSInvalid)
                            Catch ex As Exception
                                Display.SetSymbol(pFillSymbolB)
                                Display.DrawPolygon(pGeo)
                            End Try
                            If TypeOf m_pApp Is IGxApplication And Not TypeOf m_pApp Is IMxApplication Then
                                If m_bDisplayLabels Then
                                    Display.SetSymbol(pTxtSym)
                                    ' The label text is the legend class label at the index given
                                    ' by the feature's district ID value.
                                    Display.DrawText(pPoint, m_pLegendGroup.Class(PICnt).Label)
                                End If
                            End If
                        End If
                        pFeature = Cursor.NextFeature()
                    Loop
                End If

            ElseIf drawPhase = esriDrawPhase.esriDPSelection Then
                ' Selection symbol: a hollow fill with a 2-wide outline in the selection
                ' environment's default color.
                pFillSymbolB = New SimpleFillSymbolClass

                pOutLine = New SimpleLineSymbolClass
                pSelectionEnvironment = New SelectionEnvironmentClass
                pOutLine.Width = 2
                pOutLine.Color = pSelectionEnvironment.DefaultColor
                pFillSymbolB.Outline = pOutLine
                pFillSymbolB.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSHollow

                Do Until pFeature Is Nothing
                    pDraw = pFeature
                    Display.SetSymbol(pFillSymbolB)
                    pDraw.Draw(drawPhase, Display, pFillSymbolB, True, Nothing, esriDrawStyle.esriDSInvalid)
                    pFeature = Cursor.NextFeature()
                Loop
            End If

            pTopOp = Nothing
            pOutLine = Nothing
            pSelectionEnvironment = Nothing
            pPoint = Nothing
            pArea = Nothing
            pGeo = Nothing
            pTxtSym = Nothing
            pPlanSymbology = Nothing
            pFillSymbolB = Nothing
            pFeature = Nothing
            pFillSymbolB = Nothing
            pSym = Nothing

        Catch ex As Exception
            MsgBox("Error in Draw. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Draw Renderer")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the OID and the district ID field, so cursors passed to Draw carry the value it reads;
    ''' DistrictIDField is used here as a field index.
    ''' </summary>
    Private Sub IFeatureRenderer_PrepareFilter(ByVal fc As IFeatureClass, ByVal QueryFilter As IQueryFilter) Implements IFeatureRenderer.PrepareFilter

        QueryFilter.AddField(fc.OIDFieldName)
        QueryFilter.AddField(fc.Fields.Field(m_pPlan.Districts.DistrictIDField).Name)

    End Sub

    ''' <summary>
    ''' Rebuilds the active group's symbols through GetDistrictSymbol. For solid-fill or drop-line
    ''' types every district class is rebuilt; otherwise only class 0 of the single-color group,
    ''' which must already exist. An error shows a message and leaves classes changed before it as
    ''' they are.
    ''' </summary>
    Private Sub IPlanRenderer_Update() Implements IPlanRenderer.Update
        Try
            Dim iClassIndex As Integer
            Dim pPlanSymbology As PlanSymbology
            pPlanSymbology = New pelvaVan.PlanSymbology

            If m_iSymbologyType = SYMBOLOGY_SOLIDFILL Or m_iSymbologyType = SYMBOLOGY_DROPLINE Then
                If Not m_pLegendGroup Is Nothing Then
                    For iClassIndex = 0 To m_pLegendGroup.ClassCount - 1
                        m_pLegendGroup.Class(iClassIndex).Symbol = pPlanSymbology.GetDistrictSymbol(m_pLegendGroup.Class(iClassIndex).Symbol, m_iSymbologyType, m_iFillType)
                    Next
                End If
            Else
                If Not m_pSingleColorGroup Is Nothing Then
                    m_pSingleColorGroup.Class(0).Symbol = pPlanSymbology.GetDistrictSymbol(m_pSingleColorGroup.Class(0).Symbol, m_iSymbologyType, m_iFillType)
                End If
            End If

            pPlanSymbology = Nothing
            Exit Sub

        Catch ex As Exception
            MsgBox("Error in IPlanRenderer_Update. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Update Renderer")
        End Try
    End Sub


End Class
