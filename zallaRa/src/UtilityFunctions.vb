' Helper routines for the districting extension in ArcMap. GetPlanProperties finds the districting
' extension. GetPlanGeographyLayer finds the focus-map layer whose dataset matches the plan's
' geography table. CreateRenderer styles that kind of layer with one symbol per district, coloured
' from the plan's colour XML through GetColorFromXML. populateTreeView and UpdateVarsXML share one
' XML shape: a root of set elements, each holding var elements with name, status ("ON"/"OFF") and
' optional attributes. The first turns that XML into a TreeView, and the second writes the user's
' selection back into it.
Imports System.Windows.Forms
Imports System.Xml


Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Module UtilityFunctions

  Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\UserInterface\UtilityFunctions.bas"
  '
  '--------------------------------------------------------------------------------
  '
  Public Function GetPlanProperties(ByRef pApp As IApplication) As pelvaVan.IDxProperties

    ' The extension is looked up by its registered name; if ArcMap has no such extension, the cast
    ' yields Nothing.
    Dim pExtension As IExtension = pApp.FindExtensionByName("Generic Districting Extension")
    Dim pDxExtension As pelvaVan.IDxExtension = pExtension

    ' When the extension is missing the result is never assigned, so callers receive Nothing and
    ' must check for it.
    If pDxExtension IsNot Nothing Then GetPlanProperties = pDxExtension

    pDxExtension = Nothing
    pExtension = Nothing

  End Function
  '
  '--------------------------------------------------------------------------------
  '
  Public Function GetPath(ByVal sFileName As String) As String

    Dim iStrLen As Integer
    Dim c As String
    Dim iChar As Integer

    ' The backward search starts five characters from the end. For "C:\dir\file.txt" (length 15)
    ' the scan looks at positions 11, 10, 9, 8 and stops at the backslash at 7 (iChar = 8), so the
    ' result is Left(s, 6) = "C:\dir", with no trailing backslash.
    iStrLen = Len(sFileName)
    iChar = 4

    c = Mid(sFileName, iStrLen - iChar, 1)

    ' The name must contain a backslash before its last four characters; otherwise the start
    ' position for Mid drops below 1 and Mid raises an error.
    Do While c <> "\"
      iChar = iChar + 1
      c = Mid(sFileName, Len(sFileName) - iChar, 1)
    Loop
    GetPath = Left(sFileName, iStrLen - (iChar + 1))


  End Function
  '
  '-----------------------------------------------------------------------------
  '
  Public Sub populateTreeView(ByRef tvwTreeView As TreeView, _
                              ByRef anImageList As ImageList, _
                              ByRef pDocXML As XmlDocument, _
                              ByVal bCalcForm As Boolean)

    Dim sImage1 As String = "Empty"
    Dim sImage2 As String = "Full"
    Dim sImage3 As String = "Half"
    Dim sImage5 As String = "Close"
    Dim sImage6 As String = "Table"

    Dim pXMLParentNode As Object
    Dim pNextXMLParentNode As Object
    Dim lCount As Integer
    Dim lChildCount As Integer

    Dim sParentName As String
    Dim sChildName As String
    Dim sChildStatus As String
    Dim sChildOptional As String
    Dim pNode As TreeNode
    Dim pNode2 As TreeNode

    Dim sStatus As String
    Dim lVarCount As Integer
    Dim lFirstLevelCount As Integer
    Dim lSecondLevelCount As Integer

    ' The tree is cleared first, so each call rebuilds it completely from the XML.
    tvwTreeView.ImageList = anImageList
    tvwTreeView.Nodes.Clear()

    ' Each child of the document element is treated as a set; the loop walks them with nextSibling
    ' and uses the child count as its bound.
    pXMLParentNode = pDocXML.DocumentElement
    lCount = pXMLParentNode.childNodes.Length
    lVarCount = 0
    pXMLParentNode = pXMLParentNode.firstChild

    While lVarCount < lCount
      ' A set with no children ends the whole routine, so sets after it are never added to the
      ' tree.
      If pXMLParentNode.childNodes.Length = 0 Then Exit Sub

      sParentName = pXMLParentNode.GetAttribute("name")
      sStatus = pXMLParentNode.GetAttribute("status")

      'lFirstLevelCount is used to track how many variables under the given
      'node (pXMLParentNode) are ON (selected)

      If tvwTreeView.CheckBoxes = True Then  'Variable maintenance form

        ' sImage5 keeps its value from earlier sets when the status is neither ON nor OFF; in this
        ' mode the image is replaced after the children are counted anyway.
        If UCase(sStatus) = "ON" Then
          sImage5 = sImage2
        ElseIf UCase(sStatus) = "OFF" Then
          sImage5 = sImage1
        End If

        ' The set node's key is its name; the Nodes.Find calls below rely on this key to attach
        ' children.
        pNode = tvwTreeView.Nodes.Add(sParentName, sParentName, sImage5)
        pNode.Tag = "set"

        pNextXMLParentNode = pXMLParentNode.firstChild
        lChildCount = 0
        lFirstLevelCount = 0
        lSecondLevelCount = 0
        ' In the checkbox mode every variable is added, whatever its status; ON variables are
        ' checked and counted in lFirstLevelCount, all others in lSecondLevelCount.
        While lChildCount < pXMLParentNode.childNodes.Length
          If pNextXMLParentNode IsNot Nothing Then

            sChildName = pNextXMLParentNode.GetAttribute("name")
            sChildStatus = pNextXMLParentNode.GetAttribute("status")
            sChildOptional = pNextXMLParentNode.GetAttribute("optional")
            ' Find searches every level and takes the first node keyed with the set name, so set
            ' names need to be distinct for children to land under their own set.
            pNode2 = tvwTreeView.Nodes.Find(sParentName, True)(0).Nodes.Add(sChildName, sChildName, sImage6)
            If UCase(sChildStatus) = "ON" Then
              lFirstLevelCount = lFirstLevelCount + 1
              pNode2.Checked = True
            Else
              lSecondLevelCount = lSecondLevelCount + 1
            End If

            ' optional="N" marks a required variable, shown in red and tagged "Required" so other
            ' code can tell it apart from "set" nodes.
            If UCase(sChildOptional) = "N" Then
              pNode2.ForeColor = Drawing.Color.Red
              pNode2.Tag = "Required"
            End If

            pNextXMLParentNode = pNextXMLParentNode.nextSibling
          End If
          lChildCount = lChildCount + 1
        End While

      Else
        ' Without checkboxes only sets whose status is ON appear, each with only its ON variables,
        ' and the set image stays "Close".
        If UCase(sStatus) = "ON" Then
          If bCalcForm = True Then
            ' On the calculation form the "Custom Variables" set is left out entirely.
            If sParentName <> "Custom Variables" Then
              pNode2 = tvwTreeView.Nodes.Add(sParentName, sParentName, sImage5)
              pNode2.Tag = "set"
              pNextXMLParentNode = pXMLParentNode.firstChild
              lChildCount = 0
              While lChildCount < pXMLParentNode.childNodes.Length
                If pNextXMLParentNode IsNot Nothing Then

                  sChildName = pNextXMLParentNode.GetAttribute("name")
                  sChildStatus = pNextXMLParentNode.GetAttribute("status")
                  sChildOptional = pNextXMLParentNode.GetAttribute("optional")
                  If UCase(sChildStatus) = "ON" Then
                    pNode2 = tvwTreeView.Nodes.Find(sParentName, True)(0).Nodes.Add(sChildName, sChildName, sImage6)
                  End If
                  pNextXMLParentNode = pNextXMLParentNode.nextSibling
                End If
                lChildCount = lChildCount + 1
              End While
            End If
          Else
            pNode = tvwTreeView.Nodes.Add(sParentName, sParentName, sImage5)
            pNode.Tag = "set"
            pNextXMLParentNode = pXMLParentNode.firstChild
            lChildCount = 0
            While lChildCount < pXMLParentNode.childNodes.Length
              If pNextXMLParentNode IsNot Nothing Then

                sChildName = pNextXMLParentNode.GetAttribute("name")
                sChildStatus = pNextXMLParentNode.GetAttribute("status")
                sChildOptional = pNextXMLParentNode.GetAttribute("optional")
                If UCase(sChildStatus) = "ON" Then
                  pNode2 = tvwTreeView.Nodes.Find(sParentName, True)(0).Nodes.Add(sChildName, sChildName, sImage6)
                End If
                pNextXMLParentNode = pNextXMLParentNode.nextSibling
              End If
              lChildCount = lChildCount + 1
            End While
          End If
        End If
      End If

      If tvwTreeView.CheckBoxes = True Then  'Variable Maintenance form

        ' Set image from its children: no ON variable gives Empty, no OFF variable gives Full plus
        ' a checked node, and a mix gives Half. For example, two ON and one OFF gives Half.
        If lFirstLevelCount = 0 Then
          pNode.ImageKey = sImage1
        ElseIf lSecondLevelCount = 0 Then
          pNode.ImageKey = sImage2
          pNode.Checked = True
        Else
          pNode.ImageKey = sImage3
        End If
      End If

      lVarCount = lVarCount + 1
      pXMLParentNode = pXMLParentNode.nextSibling
    End While

  End Sub
  '
  '
  '
  Public Sub UpdateVarsXML(ByRef pXMLDOMDoc As XmlDocument, ByRef colSelection As ArrayList)

    'Loop through the variables in pXMLDOMDoc and find those
    'that are checked

    Dim o As Object
    Dim sNodeID As String
    Dim pDOMNode As XmlNode
    Dim pXMLNodeList As XmlNodeList
    Dim pChildNode As XmlNode

    ' First pass: every var element anywhere in the document gets status ON if its name is in
    ' colSelection and OFF otherwise.
    pXMLNodeList = pXMLDOMDoc.DocumentElement.GetElementsByTagName("var")
    Dim bSelected As Boolean
    Dim lCount As Integer
    lCount = 0
    While lCount < pXMLNodeList.Count

      pDOMNode = pXMLNodeList.Item(lCount)
      sNodeID = pDOMNode.Attributes("name").Value
      bSelected = False
      ' Selection items are compared to the name with "=", so entries must be names as strings.
      For Each o In colSelection
        If o = sNodeID Then
          bSelected = True
          Exit For
        End If
      Next
      If bSelected = True Then
        pDOMNode.Attributes("status").Value = "ON"
      Else
        pDOMNode.Attributes("status").Value = "OFF"
      End If
      lCount = lCount + 1
    End While

    'Next I need to update/adjust the set status based on the
    'variable status

    ' Loop through the sets and update the sets that have On variables so that their statuses are On too.
    pXMLNodeList = pXMLDOMDoc.DocumentElement.GetElementsByTagName("set")
    ' Second pass: it must run after the var pass, because a set's status is derived from the var
    ' statuses just written. A set is ON if at least one child is ON; a set with no children
    ' becomes OFF.
    lCount = 0
    While lCount < pXMLNodeList.Count
      pDOMNode = pXMLNodeList.Item(lCount)

      Dim pChildNodeList As XmlNodeList
      pChildNodeList = pDOMNode.ChildNodes
      bSelected = False
      'Check all of the child nodes and if any one child (variable) is "on" set bSelected to true
      If pChildNodeList.Count > 0 Then
        Dim iChildCount As Integer = 0
        While iChildCount < pChildNodeList.Count
          pChildNode = pChildNodeList.Item(iChildCount)
          ' Every child of a set is expected to carry a status attribute; one without it makes
          ' Attributes("status") Nothing.
          If pChildNode.Attributes("status").Value = "ON" Then
            bSelected = True
            Exit While
          End If
          iChildCount += 1
        End While

      End If
      If bSelected = True Then
        pDOMNode.Attributes("status").Value = "ON"
      Else
        pDOMNode.Attributes("status").Value = "OFF"
      End If

      lCount += 1
    End While

  End Sub
  '
  '--------------------------------------------------------------------------------
  '
  Public Function GetPlanGeographyLayer(ByRef pApp As IApplication, _
                                        ByRef pPlanProps As esriDistGenPlan.IPlanProperties) As IFeatureLayer

    ' Any runtime error jumps to ErrorHandler, shows a message and still falls through to
    ' StandardExit, so the caller gets Nothing.
    On Error GoTo ErrorHandler

    Dim pMxDocument As IMxDocument
    Dim pMap As IMap
    Dim pFeatureClass As IFeatureClass
    Dim pDataset As IDataset
    Dim pLayer As ILayer
    Dim pFeatureLayer As IFeatureLayer

    Dim lCount As Integer
    Dim pObj As Object
    ' With no application supplied, the running ArcMap is reached through AppRef. Because pApp is
    ' ByRef, the caller's variable is set to it as well.
    If pApp Is Nothing Then
      pObj = CreateObject("esriFramework.AppRef")
      pApp = pObj
    End If
    pMxDocument = pApp.Document
    pMap = pMxDocument.FocusMap

    GetPlanGeographyLayer = Nothing
    ' Only the focus map's layers returned by index are examined. Layers without a feature class
    ' are skipped.
    For lCount = 0 To pMap.LayerCount - 1
      pLayer = pMap.Layer(lCount)
      If TypeOf pLayer Is IFeatureLayer Then
        pFeatureLayer = pLayer
        pFeatureClass = pFeatureLayer.FeatureClass
        If Not pFeatureClass Is Nothing Then
          pDataset = pFeatureClass
          ' Dataset names match case-insensitively; the first matching layer wins and ends the
          ' loop.
          If UCase(pDataset.Name) = UCase(pPlanProps.PlanGeogTable) Then
            GetPlanGeographyLayer = pFeatureLayer
            Exit For
          End If
        End If
      End If
    Next lCount

    GoTo StandardExit

ErrorHandler: MsgBox("Error in GetPlanGeographyLayer.", vbInformation, "Plan Geography Layer")

StandardExit:

    'note that we do NOT finally release pObj even though it was created in this
    'function because it belongs to ArcMap, not us

    pMxDocument = Nothing
    pMap = Nothing
    pFeatureClass = Nothing
    pDataset = Nothing
    pLayer = Nothing
    pFeatureLayer = Nothing


  End Function
  '
  '-------------------------------------------------------------------------------------
  '
  Public Sub CreateRenderer(ByVal pLayer As IFeatureLayer, ByVal pPlanProp As esriDistGenPlan.IPlanProperties, ByVal displayLabel As Boolean)

    Dim pGeoFeatLyr As IGeoFeatureLayer
    Dim pFeatureClass As IFeatureClass = pLayer.FeatureClass
    Dim pUniqueValueRenderer As IUniqueValueRenderer = New UniqueValueRenderer
    Dim pRandomColorRamp As IRandomColorRamp = New RandomColorRamp
    Dim pSimpleFillSymbol As ISimpleFillSymbol = New SimpleFillSymbol
    Dim pEnumStyleGalleryItem As ESRI.ArcGIS.Display.IEnumStyleGalleryItem

    Dim pPlanSymbology As New pelvaVan.PlanSymbology

    Dim pOutlineSymbol As IFillSymbol

    ' The plan's colour XML is parsed once here and read for each feature by GetColorFromXML.
    Dim valuesXML As New XmlDocument
    valuesXML.LoadXml(pPlanProp.ColorsXML)

    pGeoFeatLyr = pLayer

    pRandomColorRamp.Size = 51
    Dim bReturn As Boolean
    pRandomColorRamp.CreateRamp(bReturn)
    Dim pEnumColors As IEnumColors
    pEnumColors = pRandomColorRamp.Colors

    Dim sValueField As String
    sValueField = pPlanProp.DistrictCaption
    ' The renderer keys symbols on the field named by the plan's DistrictCaption, so each distinct
    ' value of that field gets its own class.
    pUniqueValueRenderer.FieldCount = 1
    pUniqueValueRenderer.Field(0) = sValueField

    Dim pCursor As IFeatureCursor
    Dim pFeature As IFeature
    ' The cursor reads every feature (no filter). It is released in Finally even if rendering
    ' throws.
    pCursor = pFeatureClass.Search(Nothing, False)
    Try
    pFeature = pCursor.NextFeature()
    Dim pFC As IFeatureClass
    pFC = pLayer.FeatureClass

    pEnumStyleGalleryItem = pPlanSymbology.GetFillColors("Fill Symbols", sValueField)

    ' Only polygon feature classes receive a renderer or labels; for any other shape type nothing
    ' on the layer changes.
    If pFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
      Dim k As Integer = 0
      While Not pFeature Is Nothing
        pSimpleFillSymbol = New SimpleFillSymbol
        pOutlineSymbol = New SimpleFillSymbol
        Dim vFeatureCount As Long
        vFeatureCount = pFeatureClass.FeatureCount(Nothing)
        pRandomColorRamp.Size = vFeatureCount
        pRandomColorRamp.CreateRamp(bReturn)


        ' DIST_ID selects the colour entry, while the caption field value selects the renderer
        ' class.
        Dim iDist_ID As Integer = pFeature.Value(pFeatureClass.FindField("DIST_ID"))

        ' With single-colour symbology no XML colour is applied, and the default fill colour is
        ' left for GetDistrictSymbol to adjust.
        If pPlanProp.SymbologyType <> SYMBOLOGY_SINGLECOLOR Then
          pOutlineSymbol.Color = GetColorFromXML(valuesXML, iDist_ID)
          pSimpleFillSymbol.Color = pOutlineSymbol.Color

        End If

        Dim sDistNum As String
        sDistNum = pFeature.Value(pFeatureClass.FindField(sValueField))

        pUniqueValueRenderer.AddValue(sDistNum, sValueField, pSimpleFillSymbol)
        ' The symbol just added is replaced by one built by PlanSymbology from the plan's
        ' symbology and fill types.
        pUniqueValueRenderer.Symbol(sDistNum) = pPlanSymbology.GetDistrictSymbol(pUniqueValueRenderer.Symbol(sDistNum), pPlanProp.SymbologyType, pPlanProp.FillType)

        pUniqueValueRenderer.Label(sDistNum) = sDistNum
        pFeature = pCursor.NextFeature()
        k = k + 1

      End While

      ' The renderer is attached only after every feature has been visited, so the layer is
      ' redrawn with the complete set of classes.
      pGeoFeatLyr.Renderer = pUniqueValueRenderer

      ' The label expression is the caption field in square brackets, so labels show the same
      ' value as the renderer classes.
      If displayLabel = True Then
        Dim addLabel As New pelvaVan.LabelRenderer
        Dim pTextSymbol As ITextSymbol
        pTextSymbol = addLabel.GetLabelSymbol()
        Dim pDxExtension As New pelvaVan.DxExtension
        pDxExtension.DisplayLabels(pGeoFeatLyr, pTextSymbol, "[" + sValueField + "]")
      End If

    End If
    Finally
    ' FinalReleaseComObject drops the runtime wrapper at once, so the underlying cursor is freed
    ' now rather than at garbage collection.
    If pCursor IsNot Nothing Then
      System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
    End If
    pCursor = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Looks up the colour whose id matches the district. It returns an RgbColor built from the red,
  ''' green and blue attributes, or Nothing if there is no match or an error occurs.
  ''' </summary>
  Private Function GetColorFromXML(ByRef pXML As XmlDocument, ByVal Dist_ID As Integer) As IRgbColor   'The values in this XML file are stored by district id
    Try

      Dim iRed As Integer
      Dim iGreen As Integer
      Dim iBlue As Integer

      Dim pNode As XmlNode
      Dim pColor As IRgbColor

      ' For Dist_ID 7 the first query matches id="7"; if nothing matches, the second tries id="
      ' 7", which has a leading space.
      Dim pNodeList As XmlNodeList = pXML.SelectNodes("symbolcolors/color[@id='" & Dist_ID & "']")
      If pNodeList.Count = 0 Then
        pNodeList = pXML.SelectNodes("symbolcolors/color[@id=' " & Dist_ID & "']")
      End If
      ' Only the first matching color element is used when an id repeats.
      pNode = pNodeList.Item(0)
      If Not pNode Is Nothing Then
        iRed = pNode.Attributes("red").Value
        iGreen = pNode.Attributes("green").Value
        iBlue = pNode.Attributes("blue").Value

        pColor = New RgbColor
        pColor.Red = iRed
        pColor.Green = iGreen
        pColor.Blue = iBlue
        GetColorFromXML = pColor
      Else
        GetColorFromXML = Nothing
      End If
      pNode = Nothing
      pNodeList = Nothing
      pColor = Nothing
    Catch ex As Exception
      ' Errors, such as missing or non-numeric colour attributes, are reported in a message box,
      ' and the function then returns Nothing.
      MsgBox("Error in GetColorFromXML.", vbInformation, "Get Color From XML")
    End Try
  End Function

End Module
