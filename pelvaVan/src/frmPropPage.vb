' Shows a renderer's district legend classes in a grid so the user can recolor and rename them,
' then writes the edits back to the plan. InitControls fills the grid from the renderer's first
' legend group and records the symbology type. The double-click handler edits a swatch through the
' color browser or a name through frmDistrictName, and tells the page site the page changed.
' InitRenderer later copies each grid row back into its legend class, stores the colors as XML on
' the plan properties and pushes renamed districts to the plan geography layer and the plan table.
' InitControls must run first, because it sets the legend group and symbology type that the later
' methods read.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports System.Xml
Imports esriDistGenPlan

Friend Class frmPropPage
  ''' <summary>
  ''' The page site is used to report edits through PageChanged, so setPageSite must be called
  ''' before the user edits any cell.
  ''' </summary>
  Private m_pSite As ESRI.ArcGIS.Framework.IComPropertyPageSite
  Dim m_cellPosition As Short
  Dim m_colLength As Short
  Dim m_cRamp As New ArrayList
  Dim m_bFlagLoaded As Boolean
  ''' <summary>
  ''' Symbology type read from the plan renderer in InitControls. Both InitControls and InitRenderer
  ''' use it to choose between fill color and outline color.
  ''' </summary>
  Dim m_iSymbologyType As Integer
  ''' <summary>
  ''' The legend group filled in InitControls. Grid row i+1 always maps to class i, and row 0 holds
  ''' the headers.
  ''' </summary>
  Dim m_pLegendGroup As ILegendGroup
  Dim m_pSymbol As ISimpleFillSymbol
  Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
  Dim m_pDxExtension As IDxExtension
  Dim m_pPlanProps As IPlanProperties
  ''' <summary>
  ''' Set to True before a color edit. GetCurrentColor clears it on error so the caller keeps the
  ''' old swatch.
  ''' </summary>
  Dim m_bColorOK As Boolean
  Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DistrictingExtension\frmPropertyPage.frm"

  Public Function setPageSite(ByVal InPageSite As IComPropertyPageSite) As Object
    m_pSite = InPageSite
  End Function

  ''' <summary>
  ''' Reads the app, extension and plan properties once, then builds a 4-column grid with one header
  ''' row plus one row per legend class. For example, 5 classes give 6 grid rows. Column 0 shows the
  ''' swatch, column 1 is a 10-pixel spacer and column 2 holds the label.
  ''' </summary>
  Public Sub InitControls(ByRef pRend As IFeatureRenderer)
    On Error GoTo L0

    If m_pApp Is Nothing Then
      Dim appObj As System.Object
      appObj = CreateObject("esriFramework.AppRef")
      m_pApp = CType(appObj, ESRI.ArcGIS.Framework.IApplication)
    End If

    If m_pDxExtension Is Nothing Then
      ' The extension is cached in a field so later calls in this form reuse it instead of looking
      ' it up again.
      m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
    End If
    m_pPlanProps = m_pDxExtension.Plan

    Dim pPlanRend As IPlanRenderer
    ' The renderer passed in must also implement the plan renderer and legend info interfaces. If
    ' it does not, the cast fails and the handler shows the error box.
    pPlanRend = pRend
    m_iSymbologyType = pPlanRend.SymbologyType

    cmdUp.Enabled = False
    cmdDown.Enabled = False

    m_cellPosition = 1
    Dim pClassBreaksRend As ILegendInfo
    pClassBreaksRend = pRend
    m_pLegendGroup = pClassBreaksRend.LegendGroup(0)
    ' Editing is turned off on the legend group itself, so labels and colors change only through
    ' this grid.
    m_pLegendGroup.Editable = False

    msGrid.RowCount = m_pLegendGroup.ClassCount + 1
    msGrid.ColumnCount = 4
    msGrid.AllowUserToResizeColumns = True
    msGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
    msGrid.ScrollBars = ScrollBars.Vertical
    msGrid.BackColor = System.Drawing.Color.White
    msGrid.BackgroundColor = System.Drawing.Color.White
    msGrid.RowHeadersVisible = False
    msGrid.ColumnHeadersVisible = False


    msGrid.Rows(0).Cells(0).Value = "Color"
    msGrid.Rows(0).Cells(1).Value = ""
    msGrid.Rows(0).Cells(2).Value = "District"
    msGrid.Rows(0).Cells(3).Value = ""


    msGrid.Rows(0).Cells(0).Style.BackColor = Color.LightGray
    msGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray
    msGrid.Rows(0).Cells(2).Style.BackColor = Color.LightGray
    msGrid.Rows(0).Cells(3).Style.BackColor = Color.LightGray

    '-----//set the width of the first column for separation//-----
    msGrid.Columns(1).Width = 10

    '-----//fill each row with the swatch of that color, the 
    ' label of value, the label, and the symbol fill//-----

    Dim i As Short

    Dim pSimpleFillSymbol As IFillSymbol
    Dim pColor As IColor
    Dim rgbNum As Integer
    Dim tempName As String
    Dim pLineSymbol As ILineSymbol

    For i = 0 To m_pLegendGroup.ClassCount - 1
      tempName = m_pLegendGroup.Class(i).Label
      ' Long labels are cut for display. A 42-character label shows only its first 30 characters,
      ' and InitRenderer later writes that shortened text back as the class label.
      If Len(tempName) > 30 Then tempName = Strings.Left(tempName, 30)
      msGrid.Rows(i + 1).Cells(2).Value = tempName

      pSimpleFillSymbol = m_pLegendGroup.Class(i).Symbol
      ' Solid-fill plans carry the district colour in the fill. Other types carry it in the
      ' outline, and InitRenderer writes it back to the same place.
      If m_iSymbologyType = DrawType.FillWithDropLine Then
        pColor = pSimpleFillSymbol.Color
      Else
        pLineSymbol = pSimpleFillSymbol.Outline
        pColor = pLineSymbol.Color
      End If

      ' The ESRI RGB value uses the same packed layout as an OLE color, so FromOle turns it
      ' directly into a .NET color.
      rgbNum = pColor.RGB

      '-----//set the background of the color cell to the color of district//-----
      msGrid.Rows(i + 1).Cells(0).Style.BackColor = ColorTranslator.FromOle(rgbNum)
      '-----//no resizing allowed//-----
      msGrid.Rows(i + 1).Resizable = DataGridViewTriState.False

    Next i

    ' The load flag is set only when the loop finishes, because an error jumps past this line to
    ' the message box.
    m_bFlagLoaded = True

    GoTo FuncExit
L0:
    MsgBox("InitControls Error")
FuncExit:

    pClassBreaksRend = Nothing
  End Sub

  ''' <summary>
  ''' Opens the ESRI color browser on the given color. It returns the picked color on OK or the
  ''' original value on Cancel, and it reports a change to the page site before reading the pick.
  ''' </summary>
  Private Function GetCurrentColor(ByVal rgbNum As Integer) As Integer
    On Error GoTo L0

    '-----//creates a color cell dialog object//-----

    '-----//creates a color CELL with that color (object)//-----

    Dim pRgbCol As IRgbColor

    pRgbCol = New RgbColor
    pRgbCol.RGB = rgbNum


    Dim clrBrowser As IColorBrowser = New ColorBrowser
    clrBrowser.Color = pRgbCol

    If clrBrowser.DoModal(picPropPage.Handle.ToInt32) = True Then

      m_pSite.PageChanged()

      Dim pColor As IRgbColor
      ' Assigning the browser's color to an RGB interface raises error 13 (type mismatch) when the
      ' user picks a non-RGB color. That error is handled below with its own message.
      pColor = clrBrowser.Color

      GetCurrentColor = pColor.RGB

      pColor = Nothing
    Else
      Return pRgbCol.RGB

    End If

    Exit Function

L0:
    If Err.Number = 13 Then
      '-----//no updating of color needed//-----
      MsgBox("A district color can only be assigned in RGB values.", MsgBoxStyle.Information, "District Color")
    Else
      MsgBox("GetCurrentColor - " & Err.Number & "  " & Err.Description, MsgBoxStyle.Information, "Color Browser")
    End If

    ' Clearing the flag tells msGrid_CellDoubleClick not to apply whatever value was returned from
    ' the error path.
    m_bColorOK = False

  End Function

  ''' <summary>
  ''' Writes every grid row back into its legend class and saves all colors as one XML document on
  ''' the plan properties. The fill/outline choice follows the symbology type from InitControls. The
  ''' XML target, single-color or multi-color, follows the plan's own symbology type.
  ''' </summary>
  Public Sub InitRenderer(ByRef pInRend As IFeatureRenderer)

    Try
      Dim appObj As System.Object
      Dim pPlanGeog As IFeatureLayer
      Dim pPlan As IPlan

      If m_pApp Is Nothing Then
        appObj = CreateObject("esriFramework.AppRef")
        m_pApp = CType(appObj, ESRI.ArcGIS.Framework.IApplication)
      End If

      If m_pDxExtension Is Nothing Then
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
      End If
      ' Cached references are filled only when missing, so this method also works if the page was
      ' not loaded in this instance. It still needs m_pLegendGroup from InitControls.
      If m_pPlanProps Is Nothing Then
        m_pPlanProps = m_pDxExtension.Plan
      End If



      Dim iSymbologyType As Integer
      iSymbologyType = m_pPlanProps.SymbologyType
      pPlan = m_pPlanProps

      pPlanGeog = UtilityFunctions.GetPlanGeographyLayer(m_pApp, m_pPlanProps)
      If pPlanGeog Is Nothing Then
        MsgBox("pPlanGEog is nothing")
      End If

      Dim oXml As System.Xml.XmlDocument

      oXml = Nothing
      Dim oSingleXml As System.Xml.XmlDocument
      oSingleXml = Nothing

      If iSymbologyType = esriDistGenPlan.DrawType.JustFillOColors Then

        oSingleXml = New System.Xml.XmlDocument
        UtilityFunctions.InitializeColorsXMLDOC(oSingleXml, "singlecolor")
      Else
        oXml = New System.Xml.XmlDocument
        UtilityFunctions.InitializeColorsXMLDOC(oXml, "symbolcolors")
      End If

      '-----//UPDATE COLOR SCHEME BASICALLY FROM PROPERTY NOW//-----
      '-----//loop through each class in the renderer & reapply it according to the user's changes//-----
      Dim i As Integer
      Dim pFillSymbol As IFillSymbol
      Dim pLineSymbol As ILineSymbol
      Dim pColor As IColor

      For i = 0 To (m_pLegendGroup.ClassCount - 1)

        pColor = New RgbColor

        ' ToOle packs the swatch color as an OLE integer, which is the layout the RGB property
        ' expects. Pure red, for example, gives 255.
        pColor.RGB = Convert.ToUInt32(ColorTranslator.ToOle(msGrid.Rows(i + 1).Cells(0).Style.BackColor))
        pFillSymbol = m_pLegendGroup.Class(i).Symbol
        If m_iSymbologyType = DrawType.FillWithDropLine Then
          pFillSymbol.Color = pColor
        Else
          pLineSymbol = pFillSymbol.Outline
          pLineSymbol.Color = pColor
          pFillSymbol.Outline = pLineSymbol
        End If

        If iSymbologyType = esriDistGenPlan.DrawType.JustFillOColors Then
          UtilityFunctions.InsertColorNode(oSingleXml, i, pColor, True)
        Else
          UtilityFunctions.InsertColorNode(oXml, i, pColor, False)
        End If

        m_pLegendGroup.Class(i).Symbol = pFillSymbol
        m_pLegendGroup.Class(i).Label = msGrid.Rows(i + 1).Cells(2).Value

        ' Class 0 is skipped, so the first class is never renamed and never pushed to district
        ' tables.
        If i > 0 Then
          ' The comparison ignores case, so changing only case ("north" to "North") is not written
          ' to the plan, layer or table.
          If UCase(msGrid.Rows(i + 1).Cells(2).Value) <> UCase(pPlan.Districts.District(i).Name) Then
            pPlan.Districts.District(i).Name = msGrid.Rows(i + 1).Cells(2).Value
            UpdateDistNameInPlanGeog(pPlanGeog, pPlan.Districts.District(i).DistrictNumber, pPlan.Districts.District(i).Name)
            ' The flag is raised only when at least one name actually differs from the plan.
            m_pPlanProps.DistrictsUpdated = True
            UpdatePTabDistName(pPlan.Districts.District(i).DistrictNumber, pPlan.Districts.District(i).Name)
          End If
        End If
        pColor = Nothing

      Next i

      If iSymbologyType = esriDistGenPlan.DrawType.JustFillOColors Then
        m_pPlanProps.SingleColorXML = oSingleXml.OuterXml
      Else
        m_pPlanProps.ColorsXML = oXml.OuterXml
      End If

      pPlan = Nothing
      pFillSymbol = Nothing
      pLineSymbol = Nothing
      pPlanGeog = Nothing
      oXml = Nothing
      oSingleXml = Nothing


    Catch ex As Exception
      MsgBox("Error in InitRenderer. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Init Renderer")
    End Try
  End Sub

  ''' <summary>
  ''' Opens an update cursor on features whose DIST_ID matches and writes the new name into
  ''' DIST_NAME. Only the first matching feature is changed. The cursor is released on both the
  ''' success and error paths.
  ''' </summary>
  Private Sub UpdateDistNameInPlanGeog(ByRef pPlanGeog As IFeatureLayer, ByVal nDistID As Integer, ByVal sDistName As String)
    On Error GoTo L0
    Dim pQF As IQueryFilter
    Dim pFCursor As IFeatureCursor
    Dim pFeat As IFeature

    pQF = New QueryFilter
    pQF.WhereClause = "DIST_ID = " & nDistID
    pQF.SubFields = "*"
    pFCursor = pPlanGeog.FeatureClass.Update(pQF, False)
    pFeat = pFCursor.NextFeature
    If Not pFeat Is Nothing Then
      pFeat.Value(pFeat.Fields.FindField("DIST_NAME")) = sDistName
      pFCursor.UpdateFeature(pFeat)
    End If

    If Not pFCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)

    pQF = Nothing
    pFeat = Nothing
    pFCursor = Nothing

    Exit Sub

L0:
    MsgBox("Error in UpdateDistNameInPlanGeog. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Update District Name")
    If Not pFCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)
    pFCursor = Nothing

  End Sub

  ''' <summary>
  ''' Renames the district in the plan table in two passes: rows whose DIST_ID matches get a new
  ''' DIST_NAME, then rows whose PROP_ID matches get a new PROP_NAME. Afterwards the statistics form
  ''' is repopulated so it shows the new name.
  ''' </summary>
  Private Sub UpdatePTabDistName(ByVal nDistID As Integer, ByRef sDistName As String)
    On Error GoTo L0

    Dim pStats As PlanStatistics
    pStats = m_pDxExtension.PlanStatistics

    Dim pFWsp As IFeatureWorkspace
    Dim pDxAdmin As elneVo.DxAdmin_ado
    pDxAdmin = New elneVo.DxAdmin_ado
    pDxAdmin.DXWSPath = m_pPlanProps.PlanWorkspacePath
    pFWsp = pDxAdmin.GetDxWorkspace(m_pPlanProps.PlanWorkspacePath)
    pDxAdmin = Nothing

    Dim pTable As ITable
    pTable = pFWsp.OpenTable(m_pPlanProps.PlanTable)

    Dim pQF As IQueryFilter
    pQF = New QueryFilter
    pQF.WhereClause = "DIST_ID = " & nDistID
    pQF.SubFields = "*"
    Dim pCursor As ICursor
    pCursor = pTable.Update(pQF, False)
    Dim pRow As IRow
    pRow = pCursor.NextRow
    Do Until pRow Is Nothing
      pRow.Value(pRow.Fields.FindField("DIST_NAME")) = sDistName
      pCursor.UpdateRow(pRow)
      ' Each row is released right after its update so COM row objects do not pile up while the
      ' cursor advances.
      System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRow)
      pRow = pCursor.NextRow
    Loop

    pQF = New QueryFilter
    pQF.WhereClause = "PROP_ID = " & nDistID
    pQF.SubFields = "*"
    ' The first cursor must be released before the second pass reuses the variable for a new
    ' update cursor.
    If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
    pCursor = pTable.Update(pQF, False)
    pRow = pCursor.NextRow
    Do Until pRow Is Nothing
      pRow.Value(pRow.Fields.FindField("PROP_NAME")) = sDistName
      pCursor.UpdateRow(pRow)
      System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRow)
      pRow = pCursor.NextRow
    Loop

    pStats.PopulateAllStatsForm()

    GoTo L1

L0:
    MsgBox("Error in UpdatePTabDistName. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Update District Name")

' Cleanup runs after both normal completion and the error message, so the open cursor is always
' released.
L1:
    pFWsp = Nothing
    pTable = Nothing
    pQF = Nothing
    If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
    pCursor = Nothing
    pRow = Nothing
    pDxAdmin = Nothing
    pStats = Nothing

  End Sub

  Private Sub cmdFillPattern_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFillPattern.Click
    On Error GoTo L0
    MsgBox("Not Implemented Yet", MsgBoxStyle.Exclamation, "Fill Symbol")
    Exit Sub
L0:
    MsgBox("Error in cmdFillPattern_Click. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
  End Sub

  ''' <summary>
  ''' Drops every COM and collection reference the page holds when the form closes.
  ''' </summary>
  Private Sub frmPropPage_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    Try
      m_pLegendGroup = Nothing
      m_pSymbol = Nothing
      m_pSite = Nothing
      m_cRamp = Nothing
      m_pApp = Nothing
      m_pDxExtension = Nothing
      m_pPlanProps = Nothing

    Catch ex As Exception
      MsgBox("Error in Form_Unload. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
    End Try
  End Sub

  Private Sub msGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles msGrid.MouseClick
    Try

      '-----//turn on/off buttons//-----
      m_cellPosition = msGrid.CurrentCell.RowIndex

      If msGrid.RowCount > 1 Then
        cmdUp.Enabled = True
        cmdDown.Enabled = True
      End If

    Catch ex As Exception
      MsgBox("Error in msGrid_Click. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
    End Try
  End Sub


  ''' <summary>
  ''' A double-click on column 0 edits the color and a double-click on column 2 edits the name. Both
  ''' use the current cell, so row 0 (the header) and column 1 do nothing useful here.
  ''' </summary>
  Private Sub msGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles msGrid.CellDoubleClick

    Try

      'did we click on a label name of district or on the color?
      m_bColorOK = True

      Dim nameForm As frmDistrictName
      Dim pCNames As New ArrayList
      Dim j As Integer

      ' Collects every district label in class order, so list index k matches class k and grid row
      ' k+1.
      For j = 1 To msGrid.RowCount - 1
        pCNames.Add(msGrid.Rows(j).Cells(2).Value)
      Next

      If msGrid.CurrentCell.ColumnIndex = 0 Then


        Dim nColor As Integer
        Dim newColor As Integer

        nColor = (ColorTranslator.ToOle(msGrid.CurrentCell.Style.BackColor))

        newColor = GetCurrentColor(nColor)
        If m_bColorOK Then
          msGrid.CurrentCell.Style.BackColor = ColorTranslator.FromOle(newColor)
          m_bColorOK = True
        End If

      ElseIf msGrid.CurrentCell.ColumnIndex = 2 Then

        ' RowIndex greater than 1 excludes both the header row and row 1, which holds class 0.
        If msGrid.CurrentCell.RowIndex > 1 Then
          '-----//can't allow the user to rename the 1st class "Not in a District"//-----
          Dim pDxEdit As IDxEdit
          pDxEdit = m_pDxExtension
          ' Names are locked while the plan is in an edit session, because InitRenderer writes
          ' renamed districts straight into the plan layer and table.
          If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
            MsgBox("You cannot edit district names while the plan is being edited.", MsgBoxStyle.Information, "District Name")
          Else
            '-----//change the field name//-----
            '-----//user should be prompted to change the name//-----
            nameForm = New frmDistrictName

            nameForm.ColDistNames = pCNames
            ' CurrRow is the class index. For example, grid row 3 gives CurrRow 2, which is the
            ' position of that name in ColDistNames.
            nameForm.CurrRow = msGrid.CurrentCell.RowIndex - 1
            nameForm.DistrictName = msGrid.CurrentCell.Value
            nameForm.ShowDialog()
            ' The grid cell and page site change only when the dialog reports a rename. The actual
            ' write to the plan happens later in InitRenderer.
            If nameForm.ChangeName = True Then
              msGrid.CurrentCell.Value = nameForm.DistrictName
              m_pSite.PageChanged()
            End If
            nameForm.Close()
          End If
        End If
      End If

      nameForm = Nothing

    Catch ex As Exception
      MsgBox("Error in msGrid_CellDoubleClick. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
      Exit Sub
    End Try

  End Sub

  ''' <summary>
  ''' Each time any cell loses focus, every name cell in the data rows goes back to black text on a
  ''' white background.
  ''' </summary>
  Private Sub msGrid_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles msGrid.CellLeave

    Try

      Dim i As Integer
      'make sure all the cells go back to white backgrounds...
      For i = 1 To msGrid.RowCount - 1

        msGrid.Rows(i).Cells(2).Style.BackColor = Color.White
        msGrid.Rows(i).Cells(2).Style.ForeColor = Color.Black

      Next


    Catch ex As Exception
      MsgBox("Error in msGrid_LeaveCell. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
    End Try


  End Sub

End Class
