Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework


''' <summary>
''' Holds a private style gallery loaded with the Districting style. Every symbol lookup below
''' searches this gallery by class, category and item name, so the names used must exist in that
''' style file.
''' </summary>
Public Class PlanSymbology
	
	Private m_pStyleGallery As IStyleGallery
	Private m_pSGStorage As IStyleGalleryStorage

    ''' <summary>
    ''' SetAppHome must run first because the style file path is built from g_AppHome.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        SetAppHome()
        m_pStyleGallery = New StyleGallery
        ' This is the same gallery object, seen through IStyleGalleryStorage so the style file can
        ' be added to it.
        m_pSGStorage = m_pStyleGallery
        'add the style to the style gallery
        m_pSGStorage.AddFile(g_AppHome & "\Styles\Districting.style")
    End Sub

    ''' <summary>
    ''' Each new instance loads the Districting style again, so every caller that creates a
    ''' PlanSymbology pays that load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ' ------------------------------------------------------------------------------------------
    ' Function: GetDistrictSymbol()
    ' Assign symbologies based on the passed in parameters. There are four available symbologies 
    ' including by label, by range, by color index, and by outline only. iFill parameter is valid
    ' only when using the first symbology.
    ' PARAMETERS:
    '	pSymbol - (Input) input symbol 
    '	iSymbologyType - (Input) symbology type
    '	iFillType - (Input) fill types (colors) only used if label symbology is used
    ' ------------------------------------------------------------------------------------------
    Public Function GetDistrictSymbol(ByVal pSymbol As ISimpleFillSymbol, ByVal iSymbologyType As Integer, ByVal iFillType As Integer) As ISymbol
		Dim pCartographicLineSymbol As ICartographicLineSymbol
		Dim pLineProperties As ILineProperties
		Dim pSimpleFillSymbol As ISimpleFillSymbol
		Dim pSimpleLineSymbol As ISimpleLineSymbol
		Dim pRGBColor As IRgbColor
        Dim pSimpleLineSymbol1 As ISimpleLineSymbol
        Dim pRgbColor1 As IRgbColor

        ' Types 1 and 2 change the passed symbol itself and return that same object. Type 0
        ' returns a new symbol. Any other type returns Nothing.
        If iSymbologyType = SYMBOLOGY_DROPLINE Then
            'change the symbol to simple fill with conditional outline
            If pSymbol.Style <> esriSimpleFillStyle.esriSFSNull Then
                pCartographicLineSymbol = New CartographicLineSymbol
                pLineProperties = pCartographicLineSymbol
                pLineProperties.Offset = -2
                pCartographicLineSymbol.Cap = esriLineCapStyle.esriLCSRound
                pCartographicLineSymbol.Join = esriLineJoinStyle.esriLJSRound
                pCartographicLineSymbol.Width = 2
                ' The outline takes the fill color, so the district keeps its color after the fill
                ' is made hollow below.
                pCartographicLineSymbol.Color = pSymbol.Color
                pSymbol.Style = esriSimpleFillStyle.esriSFSNull
                pSymbol.Outline = pCartographicLineSymbol
            End If
            GetDistrictSymbol = pSymbol
        ElseIf iSymbologyType = SYMBOLOGY_SOLIDFILL Then
            'Create a simple fill symbol using gray outlines for the districts with actual fill color for the
            'labels categories. In this case the pSymbol's color property is rgbcolor for the label categories
            pSimpleFillSymbol = New SimpleFillSymbol
            ' Fill types 0 to 6 select solid or hatch styles. Any other value leaves the new
            ' symbol at its default style.
            Select Case iFillType
                Case 0
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
                Case 1
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSHorizontal
                Case 2
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSVertical
                Case 3
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSForwardDiagonal
                Case 4
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSBackwardDiagonal
                Case 5
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSCross
                Case 6
                    pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSDiagonalCross
            End Select

            ' A hollow input holds its color in the outline, as types 1 and 2 leave it, so the
            ' color is read from there.
            If pSymbol.Style = esriSimpleFillStyle.esriSFSNull Then
                pSimpleFillSymbol.Color = pSymbol.Outline.Color
            Else
                pSimpleFillSymbol.Color = pSymbol.Color
            End If
            ' Every district gets the same 1-point gray (110,110,110) outline, so only the fill
            ' tells districts apart.
            pSimpleLineSymbol1 = New SimpleLineSymbol
            pSimpleLineSymbol1.Width = 1
            pSimpleLineSymbol1.Style = esriSimpleLineStyle.esriSLSSolid
            pRgbColor1 = New RgbColor
            pRgbColor1.Red = 110
            pRgbColor1.Green = 110
            pRgbColor1.Blue = 110
            pSimpleLineSymbol1.Color = pRgbColor1
            pSimpleFillSymbol.Outline = pSimpleLineSymbol1
            GetDistrictSymbol = pSimpleFillSymbol
            pSimpleFillSymbol = Nothing
            pRgbColor1 = Nothing
            pSimpleLineSymbol1 = Nothing
        ElseIf iSymbologyType = SYMBOLOGY_SINGLECOLOR Then
            'if the pSymbol's style is not null then the symbology type is by fill color.  In this case 
            'the simple fill symbol's outline property will be used to distinguish different lock status. 
            'else this fill symbology uses outline colors to distinguish the lock status.  In this case 
            'the simple fill symbol's fill is used to distinguish the lock status.  
            pSimpleLineSymbol = New SimpleLineSymbol
            ' Unlike type 1, this outline has no offset and no round caps or joins. A hollow input
            ' keeps its outline color, but the width is reset to 2.
            pSimpleLineSymbol.Width = 2
            If Not pSymbol.Style = esriSimpleFillStyle.esriSFSNull Then
                pSimpleLineSymbol.Color = pSymbol.Color
                pSymbol.Style = esriSimpleFillStyle.esriSFSNull
            Else
                pRGBColor = pSymbol.Outline.Color
                pSimpleLineSymbol.Color = pRGBColor
            End If
            pSymbol.Outline = pSimpleLineSymbol
            GetDistrictSymbol = pSymbol
            pRGBColor = Nothing
            pSimpleLineSymbol = Nothing
        End If

        pCartographicLineSymbol = Nothing
        pLineProperties = Nothing
        pSimpleFillSymbol = Nothing
        pSimpleLineSymbol = Nothing
        pRGBColor = Nothing
        pSimpleLineSymbol1 = Nothing
        pRgbColor1 = Nothing
    End Function

	' ------------------------------------------------------------------------------------------
	' Function: GetFillColors()
	'	This function is called to get the list of fill colors or color ramps available from the 
	'   Districting style. These are used to set values for unique value renderers and to set
	'	values for CallBreak renderers in thematic renders.
	'	[in] sClassName - "Fill Symbols" or "Color Ramps"
	'	[in] sCategory -  "Thematic" or "All Colors" OR "MultiPartColorRamps"
	' ------------------------------------------------------------------------------------------
	Public Function GetFillColors(ByVal sClassName As String, ByVal sCategory As String) As IEnumStyleGalleryItem
		Dim pEnumStyleGalleryItem As IEnumStyleGalleryItem

		' An empty style set matches items from every style in the gallery. Reset lets the caller
		' start at the first item.
		pEnumStyleGalleryItem = m_pStyleGallery.Items(sClassName, "", sCategory)
		pEnumStyleGalleryItem.Reset()
		GetFillColors = pEnumStyleGalleryItem

		pEnumStyleGalleryItem = Nothing
	End Function

	' ------------------------------------------------------------------------------------------
	' Function: GetLabelSymbol()
	' This function returns white text label symbol for the district labels. 
	' ------------------------------------------------------------------------------------------
	Public Function GetLabelSymbol() As ITextSymbol
        Dim pLabelStyle As ILabelStyle
        Dim pGalleryItem As IStyleGalleryItem
        Dim pEnumItems As IEnumStyleGalleryItem

        'get label using "District 1" label (need to search)
        On Error GoTo ErrHandler

        ' This is a linear search by name and the first match wins. If no item is named "District
        ' 1", the function returns Nothing.
        pEnumItems = m_pStyleGallery.Items("Labels", "", "Districts")
        pGalleryItem = pEnumItems.Next
        Do While Not pGalleryItem Is Nothing
            If pGalleryItem.Name = "District 1" Then Exit Do
            pGalleryItem = pEnumItems.Next
        Loop

        If Not pGalleryItem Is Nothing Then
            pLabelStyle = pGalleryItem.Item
            GetLabelSymbol = pLabelStyle.Symbol
        Else
            GetLabelSymbol = Nothing
        End If
        pLabelStyle = Nothing
        pGalleryItem = Nothing
        Exit Function
' Errors are shown to the user and not raised again. The caller gets Nothing.
ErrHandler:
		' non fatal
		MsgBox("Error in GetLabelSymbol function.")
        GetLabelSymbol = Nothing
    End Function

    ''' <summary>
    ''' Same search as GetLabelSymbol, for the "Census Attributes" item. On failure it returns a
    ''' blank TextSymbol, not Nothing.
    ''' </summary>
    Public Function GetCensusAttributeLabelSymbol() As ITextSymbol
        Dim pLabelStyle As ILabelStyle
        Dim pGalleryItem As IStyleGalleryItem
        Dim pEnumItems As IEnumStyleGalleryItem

        On Error GoTo ErrHandler

        pEnumItems = m_pStyleGallery.Items("Labels", "", "Districts")
        pGalleryItem = pEnumItems.Next
        Do While Not pGalleryItem Is Nothing
            If pGalleryItem.Name = "Census Attributes" Then Exit Do
            pGalleryItem = pEnumItems.Next
        Loop

        If Not pGalleryItem Is Nothing Then
            pLabelStyle = pGalleryItem.Item
        End If
        ' If the item was not found, pLabelStyle is Nothing, so this line raises and control goes
        ' to ErrHandler.
        GetCensusAttributeLabelSymbol = pLabelStyle.Symbol
        pLabelStyle = Nothing
        pGalleryItem = Nothing
        Exit Function
ErrHandler:
		' non fatal
		MsgBox("Error in GetLabelSymbol function.")
        GetCensusAttributeLabelSymbol = New TextSymbol
    End Function

    ' ------------------------------------------------------------------------------------------
	' Function: GetSimpleFillSymbol()
	' This function returns a simple fill symbol with RGB color 
	' PARAMETERS:
	'	[in] iRed, iGreen, iBlue - RGB values
    ' ------------------------------------------------------------------------------------------
    Public Function GetSimpleFillSymbol(ByVal iRed As Integer, ByVal iGreen As Integer, ByVal iBlue As Integer) As ISimpleFillSymbol
        Dim pSimpleFillSymbol As ISimpleFillSymbol

        pSimpleFillSymbol = New SimpleFillSymbol
        Dim pRgbColor As IRgbColor

        pRgbColor = New RgbColor
        pRgbColor.Red = iRed
        pRgbColor.Green = iGreen
        pRgbColor.Blue = iBlue
        pSimpleFillSymbol.Color = pRgbColor
        GetSimpleFillSymbol = pSimpleFillSymbol
    End Function
	
	' ------------------------------------------------------------------------------------------
	' Function: GetLockSymbol()
	' Used to return a lock symbol for locked districts in the Plan view. 
	' ------------------------------------------------------------------------------------------
	Public Function GetLockSymbol() As ITextSymbol
		Dim pLabelStyle As ILabelStyle
		Dim pGalleryItem As IStyleGalleryItem
		Dim pEnumItems As IEnumStyleGalleryItem
		
		On Error GoTo ErrHandler
		
		pEnumItems = m_pStyleGallery.Items("Labels", "", "Districts")
		pGalleryItem = pEnumItems.Next
		Do While Not pGalleryItem Is Nothing
			If pGalleryItem.Name = "Lock" Then Exit Do
			pGalleryItem = pEnumItems.Next
		Loop
		
		If Not pGalleryItem Is Nothing Then
			pLabelStyle = pGalleryItem.Item
		End If
		' If no "Lock" item exists, pLabelStyle is Nothing, so this raises and ErrHandler supplies
		' the default symbol.
		GetLockSymbol = pLabelStyle.Symbol
		pLabelStyle = Nothing
		pGalleryItem = Nothing
		Exit Function
ErrHandler: 
		' non fatal
		MsgBox("Error in GetLockSymbol function.")
		GetLockSymbol = New TextSymbol
	End Function
	
	Private Sub Class_Terminate_Renamed()
		m_pStyleGallery = Nothing
		m_pSGStorage = Nothing
    End Sub

	''' <summary>
	''' References are dropped only when the garbage collector finalizes the object, not at a fixed
	''' time.
	''' </summary>
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
