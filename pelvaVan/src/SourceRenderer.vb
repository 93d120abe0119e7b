' Builds feature renderers for source-data layers through the ISourceRenderer interface, whose
' methods are private here so callers reach them only through that interface. Thematic fill colors
' and the ROY color ramp come from PlanSymbology, whose constructor adds the Districting style to
' a new gallery, so each method that creates one loads that style again. The default renderer
' instead reads fill symbols from the style gallery of the open ArcMap document. The thematic path
' creates a four-class breaks renderer, sets its field, and then hands it to
' SetClassBreaksRenderer, which reads that field to build its histogram.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices

' Created 12/01/2005
' Note: Originally in common components. But redefined as plan methods!

<ProgId("SourceRenderer_NET.SourceRenderer")> _
Public Class SourceRenderer
	Implements ISourceRenderer
	
	Const MAXIMUM_DEFAULT_CLASSES As Integer = 5
	
	#Region "Interface Methods"
	' ------------------------------------------------------------------------------------------
	' Function: GetMajorityPopRenderer()
	' This function is called from the SourceData renderer factory. This renderer 
	' creates a unique value renderer with 6 values, one for each population type.
	' Note: The object thus derives the renderer for every requirement. 
    ' ------------------------------------------------------------------------------------------
    Private Function GetMajorityPopRenderer(ByRef pTable As ITable, ByVal sField As String) As IFeatureRenderer Implements ISourceRenderer.GetMajorityPopRenderer
        Dim pPS As New PlanSymbology
        Dim pIES As IEnumStyleGalleryItem
        Dim pSGI As IStyleGalleryItem
        Dim pFS As IFillSymbol
        Dim pMMRenderer As IUniqueValueRenderer

		pMMRenderer = New UniqueValueRenderer
        With pMMRenderer
            .FieldCount = 1
            .Field(0) = sField
        End With

        ' Scans every Thematic fill symbol and keeps only the six whose gallery names match,
        ' mapping each to the one-letter code found in sField; for example, the item named
        ' "Hispanic" draws features whose value is "H".
        pIES = pPS.GetFillColors("Fill Symbols", "Thematic")
        pIES.Reset()
        pSGI = pIES.Next
        Do While Not pSGI Is Nothing
            pFS = pSGI.Item
            Select Case pSGI.Name
                Case "Black"
                    pMMRenderer.AddValue("B", "", pFS)
                Case "Hispanic"
                    pMMRenderer.AddValue("H", "", pFS)
                Case "Asian"
                    pMMRenderer.AddValue("A", "", pFS)
                Case "Minority"
                    pMMRenderer.AddValue("M", "", pFS)
                Case "Indian"
                    pMMRenderer.AddValue("I", "", pFS)
                Case "Hawaiian"
                    pMMRenderer.AddValue("P", "", pFS)
            End Select
            pSGI = pIES.Next
        Loop

        ' AddValue was given an empty label, so the legend text is set here; "M" is shown as
        ' "Majority Minority" rather than its gallery name.
        pMMRenderer.Label("B") = "Black"
        pMMRenderer.Label("H") = "Hispanic"
        pMMRenderer.Label("A") = "Asian"
        pMMRenderer.Label("M") = "Majority Minority"
        pMMRenderer.Label("I") = "American Indian"
        pMMRenderer.Label("P") = "Hawaiian"

		GetMajorityPopRenderer = pMMRenderer
        pMMRenderer = Nothing
        pPS = Nothing
        pIES = Nothing
        pSGI = Nothing
        pFS = Nothing
	End Function

	' ------------------------------------------------------------------------------------------
	' Function: GetThematicRenderer()
	' This function is called by the SourceData renderer factory. The renderer is used
	' to create a classbreaks renderer with 4 classes. This renderer is used in thematic maps.
	'
	' PARAMETERS:
	'	[in] pTable - ITable which holds the requested field values
	'	[in] field - The requested field for display (e.g. "TOTPOP")
	' RETURN VALUES:
	' 	IFeatureRenderer renderer
	' ------------------------------------------------------------------------------------------
	Private Function GetThematicRenderer(ByRef pTable As ITable, ByVal sField As String, ByVal sNormalize As String) As IFeatureRenderer Implements ISourceRenderer.GetThematicRenderer
        Dim pCBRenderer As IClassBreaksRenderer
		
		' Four breaks match the four fixed ranges SetClassBreaksRenderer writes at indexes 0 to 3.
		' Field must be set before that call, because it copies the renderer's field into the
		' table histogram.
		pCBRenderer = New ClassBreaksRenderer
        pCBRenderer.BreakCount = 4
        pCBRenderer.Field = sField

        SetClassBreaksRenderer(pTable, pCBRenderer)
        GetThematicRenderer = pCBRenderer
        pCBRenderer = Nothing
    End Function

    ' ------------------------------------------------------------------------------------------
    ' Function: SetDefaultRenderer()
    ' This function is called by the SourceData renderer factory. The renderer is used
    ' to create the default unique value renderer for the map.
    '
    ' Note: The object thus derives the renderer for every requirement. 
    ' ------------------------------------------------------------------------------------------
    Private Function SetDefaultRenderer(ByVal sField As String) As IFeatureRenderer Implements ISourceRenderer.SetDefaultRenderer
        Dim pURenderer As IUniqueValueRenderer
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pStyleGallery As IStyleGallery
        Dim pDlgEnumStyleGalleryItems As IEnumStyleGalleryItem
        Dim pStyleGalleryItem As IStyleGalleryItem
        Dim fsLocked As IFillSymbol
        Dim fsLocked2 As IFillSymbol
        Dim i As Integer

        'Create UniqueValue Renderer
        pURenderer = New UniqueValueRenderer

        With pURenderer
            .FieldCount = 1
            .Field(0) = sField
        End With

        'Symbol Frame work
        Dim app As Object = CreateObject("esriFramework.AppRef")
        ' The running ArcMap application supplies the document whose style gallery is searched,
        ' rather than the Districting style used elsewhere.
        pApp = app
        pMxDoc = pApp.Document
        pStyleGallery = pMxDoc.StyleGallery

        ' Only the Default category of ESRI.style is searched.
        pDlgEnumStyleGalleryItems = pStyleGallery.Items("Fill Symbols", "ESRI.style", "Default")    'get item enumerator for dialog
        pDlgEnumStyleGalleryItems.Reset() 'Reset

        pStyleGalleryItem = pDlgEnumStyleGalleryItems.Next
        i = 0
        ' i counts matches, not distinct names, so the scan ends after the second hit. If either
        ' name is absent, the whole category is read.
        Do While Not pStyleGalleryItem Is Nothing
            If pStyleGalleryItem.Name = "Hollow" Then
                fsLocked = pStyleGalleryItem.Item
                i = i + 1
            ElseIf pStyleGalleryItem.Name = "10% Simple hatch" Then
                fsLocked2 = pStyleGalleryItem.Item
                i = i + 1
            End If
            If i = 2 Then Exit Do
            pStyleGalleryItem = pDlgEnumStyleGalleryItems.Next
        Loop

        ' Locked features get the hatch and unlocked ones the hollow fill. A value is added only
        ' when its symbol was found, but both labels are always set.
        If Not fsLocked2 Is Nothing Then pURenderer.AddValue("LOCKED", "", fsLocked2)
        If Not fsLocked Is Nothing Then pURenderer.AddValue("UNLOCKED", "", fsLocked)
        pURenderer.Label("LOCKED") = "Locked"
        pURenderer.Label("UNLOCKED") = "Unlocked"
        SetDefaultRenderer = pURenderer

        pURenderer = Nothing
        pApp = Nothing
        pMxDoc = Nothing
        pStyleGallery = Nothing
        pDlgEnumStyleGalleryItems = Nothing
        pStyleGalleryItem = Nothing
        fsLocked = Nothing
        fsLocked2 = Nothing
    End Function

	' ------------------------------------------------------------------------------------------
	' Sub: UpdateRenderer()
	' This function is called by the SourceData renderer factory. The renderer is updated
	' after data normalization.
	'
	' PARAMETERS:
	'	[in] pTable - ITable which holds the requested field values
	'	[in/out] pRenderer - Currently set renderer
    '
    ' Note: The object thus derives the renderer for every requirement. 
	' ------------------------------------------------------------------------------------------	
    Private Sub UpdateRenderer(ByRef pTable As ITable, ByRef pRenderer As IFeatureRenderer) Implements ISourceRenderer.UpdateRenderer
        Dim pBVRenderer As IBivariateRenderer
		
		' The conversion throws unless the passed renderer implements IBivariateRenderer. The
		' legend is rebuilt on that same object, so pRenderer is not replaced.
		pBVRenderer = pRenderer
        pBVRenderer.CreateLegend()
    End Sub
	#End Region
	
	#Region "Local Functions"
	' ------------------------------------------------------------------------------------------
	' Subroutine: SetClassBreaksRenderer()
	' Sets the symbology for classbreak renderers
	' ------------------------------------------------------------------------------------------
    Private Sub SetClassBreaksRenderer(ByRef pTable As ITable, ByRef pRenderer As IFeatureRenderer)
        Dim pCBRenderer As IClassBreaksRenderer
        Dim pClassify As IClassify
        Dim pTableHistogram As ITableHistogram
        Dim pHistogram As ESRI.ArcGIS.CartoUI.IHistogram
        Dim pStatistics As Object
        Dim pFrequencies As Object
        Dim dCBs As Object
        Dim pPS As New PlanSymbology
        Dim pIES As IEnumStyleGalleryItem
        Dim pSGI As IStyleGalleryItem
        Dim i As Integer
        Dim pMPCR As IMultiPartColorRamp
        Dim pSymbol As ISimpleFillSymbol
        Dim pColors As IEnumColors
		Dim pDE As IDataExclusion
        Dim pCBUIProps As IClassBreaksUIProperties

        ' Requires a class breaks renderer. GetThematicRenderer passes one with BreakCount 4 and
        ' its Field already set.
        pCBRenderer = pRenderer
        pCBRenderer.MinimumBreak = 0
        pCBRenderer.SortClassesAscending = True
        pTableHistogram = New ESRI.ArcGIS.CartoUI.TableHistogram
        pHistogram = pTableHistogram

		pDE = pCBRenderer
		' Records whose TOTAL is 0 go into their own light gray "Unpopulated" class instead of the
		' lowest range.
		pDE.ExclusionClause = "TOTAL = 0"
		pDE.ExclusionLabel = "Unpopulated"
		pDE.ExclusionSymbol = pPS.GetSimpleFillSymbol(200, 200, 200)
		pDE.ShowExclusionClass = True
		
		pCBUIProps = pCBRenderer
        ' Fixed percentage ranges. Each low break sits 0.000001 above the previous upper break so
        ' ranges share no endpoint; for example, 35 falls in class 0 and 35.5 in class 1. Only
        ' class 0 gets its symbol here (white); classes 1 to 3 are colored from the ramp below.
        pCBUIProps.LowBreak(0) = 0
        pCBRenderer.Break(0) = 35
        pCBRenderer.Label(0) = "<= 35%"
        pCBRenderer.Symbol(0) = pPS.GetSimpleFillSymbol(255, 255, 255)

        pCBUIProps.LowBreak(1) = 35.000001
        pCBRenderer.Break(1) = 50
        pCBRenderer.Label(1) = "> 35% AND <= 50%"

        pCBUIProps.LowBreak(2) = 50.000001
        pCBRenderer.Break(2) = 65
        pCBRenderer.Label(2) = "> 50% AND <= 65%"

        pCBUIProps.LowBreak(3) = 65.000001
        pCBRenderer.Break(3) = 100
        pCBRenderer.Label(3) = "> 65%"

        pClassify = New NaturalBreaks
        ' Natural breaks is recorded as the classification method. It is computed from a histogram
        ' of the renderer's field over pTable.
        pCBUIProps.Method = pClassify.ClassID
        pTableHistogram.Field = pCBRenderer.Field
        pTableHistogram.Table = pTable
        pHistogram.GetHistogram(pStatistics, pFrequencies)

        pClassify.SetHistogramData(pStatistics, pFrequencies)
        pClassify.Classify((pCBRenderer.BreakCount))
        dCBs = pClassify.ClassBreaks

        'Create Symbology Using a Color Ramp
        pIES = pPS.GetFillColors("Color Ramps", "Census")
        pSGI = pIES.Next

        Do While Not pSGI Is Nothing
            If TypeOf pSGI.Item Is IMultiPartColorRamp Then
                If pSGI.Name = "ROY" Then pMPCR = pSGI.Item
            End If
            pSGI = pIES.Next
        Loop

        ' Three colors cover classes 1 to BreakCount - 1. With BreakCount 4 that is classes 1, 2
        ' and 3, each taking the next ramp color in order.
        pMPCR.Size = 3
        pMPCR.CreateRamp(True)
        pColors = pMPCR.Colors
        pColors.Reset()

        For i = 1 To pCBRenderer.BreakCount - 1
            pSymbol = New SimpleFillSymbol
            pSymbol.Color = pColors.Next
            pCBRenderer.Symbol(i) = pSymbol
        Next i
        pCBUIProps.ColorRamp = "ROY"

        pColors = Nothing
        pSymbol = Nothing
        pMPCR = Nothing
        pSGI = Nothing
        pIES = Nothing
        pPS = Nothing
        pCBRenderer = Nothing
        pClassify = Nothing
        pHistogram = Nothing
        pTableHistogram = Nothing
        pCBUIProps = Nothing
		pDE = Nothing
    End Sub

    ' ------------------------------------------------------------------------------------------
    ' Function: CreateUniqueValueRenderer()
    ' Creates a unique value renderers (used by the sub routing code).
    ' ------------------------------------------------------------------------------------------
    Private Function CreateUniqueValueRenderer(ByRef pTable As ITable) As IUniqueValueRenderer
        Dim pUVRenderer As IUniqueValueRenderer

        pUVRenderer = New UniqueValueRenderer

        ' No filter, so every row is read to collect the distinct SUB_REGION values.
        Dim pCursor As ICursor = pTable.Search(Nothing, False)
        Dim pDataStats As IDataStatistics

		pDataStats = New DataStatistics
        pDataStats.Cursor = pCursor
        pDataStats.Field = "SUB_REGION"

        Dim pEsumVariant As IEnumVariantSimple = pDataStats.UniqueValues
		Dim pFillSymbol As IFillSymbol
        Dim pColor1 As IColor
        Dim pColor2 As IColor
		Dim pEnumColors As IEnumColors
        Dim pRCRamp As IRandomColorRamp
        Dim i As Integer
        Dim sSubRegion As String

        With pUVRenderer
            .FieldCount = 1
            .Field(0) = "SUB_REGION"
        End With

        ' Random hues over the full 0 to 360 wheel, with value 99 to 100 and saturation 15 to 30,
        ' give light pastel fills. The ramp holds 100 colors: one is taken before the loop and one
        ' after each value.
        pRCRamp = New RandomColorRamp
        pRCRamp.StartHue = 0
        pRCRamp.MinValue = 99
        pRCRamp.MinSaturation = 15
        pRCRamp.EndHue = 360
        pRCRamp.MaxValue = 100
        pRCRamp.MaxSaturation = 30
        pRCRamp.Size = 100
        pRCRamp.CreateRamp(True)
        pEnumColors = pRCRamp.Colors
        pColor2 = Nothing
        'Set Fill Symbol
        pFillSymbol = New SimpleFillSymbol
        pColor2 = pEnumColors.Next
        pFillSymbol.Color = pColor2

        ' Each unique value is added with the symbol's current color, and then the color is
        ' advanced for the next value. The value also serves as its own label.
        For i = 0 To pDataStats.UniqueValueCount - 1
            sSubRegion = pEsumVariant.Next
            pUVRenderer.AddValue(sSubRegion, sSubRegion, pFillSymbol)
            pColor2 = pEnumColors.Next
            pFillSymbol.Color = pColor2
        Next i

        CreateUniqueValueRenderer = pUVRenderer

        ' Releases the COM cursor at once rather than leaving it to the garbage collector.
        If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        pUVRenderer = Nothing
        pCursor = Nothing
        pDataStats = Nothing
        pEsumVariant = Nothing
        pFillSymbol = Nothing
        pColor1 = Nothing
        pColor2 = Nothing
        pEnumColors = Nothing
        pRCRamp = Nothing
    End Function
	#End Region
	
End Class
