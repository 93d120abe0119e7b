' Lets the user pick how plan districts are drawn (solid or hatched fill, drop lines, or
' single-colour lines) and whether district labels show, with a preview image. SetProperties must
' be called before the form loads, because Load reads the current settings from m_pDxProperties to
' fill the controls. Control handlers refresh the preview and note renderer changes in
' m_bRendererChanged. OK always writes the label setting but writes symbology only when that flag
' is set, then hides the form so the caller can read GetOk.
Option Strict Off
Option Explicit On

Friend Class frmPlanSymbology
    Inherits System.Windows.Forms.Form
	
	Private m_pDxProperties As pelvaVan.IDxProperties
	Private m_pDocument As ESRI.ArcGIS.Framework.IDocument
	''' <summary>
	''' Set by the option and fill-type handlers; setting controls during Load raises these handlers
	''' too, so it can already be True once the form has loaded.
	''' </summary>
	Private m_bRendererChanged As Boolean
	
	Private m_bOk As Boolean
	
	Public Sub SetProperties(ByRef pDxProperties As pelvaVan.IDxProperties, ByRef pDocument As ESRI.ArcGIS.Framework.IDocument)
		m_pDxProperties = pDxProperties
		m_pDocument = pDocument
	End Sub
	
	''' <summary>
	''' Read by the caller after the form hides; True only after OK, False after Cancel.
	''' </summary>
	Public Function GetOk() As Boolean
		GetOk = m_bOk
	End Function
	
	Private Sub cboFillType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFillType.SelectedIndexChanged
		SetPreview()
		m_bRendererChanged = True
	End Sub
	
	Private Sub chkLabels_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLabels.CheckStateChanged
		SetPreview()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		m_bOk = False
		m_bRendererChanged = False
		Me.Hide()
	End Sub
	
	Private Sub cmdLabelProperties_Click()
		MsgBox("Not implemented yet")
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		m_bOk = True
        ' Labels are written whether or not the renderer changed.
        SetLabels()
        If m_bRendererChanged Then
            SetSymbologyType()
        End If
		Me.Hide()
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		m_bRendererChanged = False
	End Sub
	
	Private Sub frmPlanSymbology_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		GetSymbologyType()
		GetFillType()
		GetLabels()
		SetPreview()
	End Sub
	
	
	Private Sub frmPlanSymbology_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		' Hiding here keeps the form instance alive for reuse. Clearing the flag means a later OK
		' skips writing symbology unless a control changes again.
		m_bRendererChanged = False
		Me.Hide()
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub Form_Terminate_Renamed()
		m_bOk = False
		m_pDocument = Nothing
		m_pDxProperties = Nothing
	End Sub
	
	Private Sub optDropLine_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDropLine.CheckedChanged
        ' CheckedChanged fires for both the radio button being cleared and the one being set, so
        ' only the newly checked one acts.
        If eventSender.Checked Then
            ' Fill type only applies to solid fill, so the combo is locked for line renderers.
            cboFillType.Enabled = False
            SetPreview()
            m_bRendererChanged = True
        End If
	End Sub
	
	Private Sub optSingleColor_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSingleColor.CheckedChanged
        If eventSender.Checked Then
            cboFillType.Enabled = False
            SetPreview()
            m_bRendererChanged = True
            ' Choosing single-colour lines also forces labels on; the user can still clear the box
            ' before OK.
            chkLabels.CheckState = System.Windows.Forms.CheckState.Checked
        End If
	End Sub
	
	Private Sub optSolidFill_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSolidFill.CheckedChanged
        If eventSender.Checked Then
            cboFillType.Enabled = True
            SetPreview()
            m_bRendererChanged = True
        End If
	End Sub
	
	Private Sub GetLabels()
        If m_pDxProperties.DistrictLabels Then
            chkLabels.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkLabels.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
	End Sub
	
	Private Sub SetLabels()
		
		If (chkLabels.CheckState = System.Windows.Forms.CheckState.Checked) Then
            m_pDxProperties.DistrictLabels = True
        Else
            m_pDxProperties.DistrictLabels = False
        End If
		
	End Sub
	
	Private Sub GetFillType()
		With cboFillType
			' Item order must match the stored FillType index: index 0 is Solid Fill and index 6
			' is Diagonal Cross Hatch. SetSymbologyType stores SelectedIndex back, and SetPreview
			' matches on these exact texts.
			.Items.Clear()
			.Items.Add("Solid Fill")
			.Items.Add("Horizontal Hatch")
			.Items.Add("Vertical Hatch")
			.Items.Add("Forward Diagonal Hatch")
			.Items.Add("Backward Diagonal Hatch")
            .Items.Add("Cross Hatch")
			.Items.Add("Diagonal Cross Hatch")
			.SelectedIndex = m_pDxProperties.FillType
		End With
	End Sub
	
	
	Private Sub GetSymbologyType()
        ' Any unrecognised renderer type falls back to solid fill.
        If m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_SOLIDFILL Then
            optSolidFill.Checked = True
        ElseIf m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_DROPLINES Then
            optDropLine.Checked = True
        ElseIf m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_SINGLECOLORLINES Then
            optSingleColor.Checked = True
        Else
            optSolidFill.Checked = True
        End If
	End Sub
	
	Private Sub SetSymbologyType()

        Dim pDxExtension As pelvaVan.IDxExtension
        Dim pPlanProperties As esriDistGenPlan.IPlanProperties
        ' The same object is used through both interfaces, so the cast reaches the extension's
        ' Plan from the properties object.
        pDxExtension = m_pDxProperties
        pPlanProperties = pDxExtension.Plan

        ' Each choice is written twice, once to the extension's properties and once to the plan,
        ' using each library's own enum. FillType is stored only for solid fill, so line renderers
        ' keep the previous fill index.
        If optSolidFill.Checked Then
            m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_SOLIDFILL
            m_pDxProperties.FillType = cboFillType.SelectedIndex
            pPlanProperties.SymbologyType = esriDistGenPlan.esriDxRendererType.DX_SOLIDFILL
            pPlanProperties.FillType = cboFillType.SelectedIndex

        ElseIf optDropLine.Checked Then
            m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_DROPLINES
            pPlanProperties.SymbologyType = esriDistGenPlan.esriDxRendererType.DX_DROPLINES

        ElseIf optSingleColor.Checked Then
            m_pDxProperties.SymbologyType = pelvaVan.esriDxRendererType.DX_SINGLECOLORLINES
            pPlanProperties.SymbologyType = esriDistGenPlan.esriDxRendererType.DX_SINGLECOLORLINES
        End If
        pDxExtension = Nothing
        pPlanProperties = Nothing
    End Sub
	
	Private Sub SetPreview()
        If (optSolidFill.Checked = True) Then
            'its a sold fill type!
            Select Case cboFillType.Text
                Case "Solid Fill"
                    picPreview.Image = My.Resources.bmp129
                Case "Horizontal Hatch"
                    picPreview.Image = My.Resources.bmp130
                Case "Vertical Hatch"
                    picPreview.Image = My.Resources.bmp131
                Case "Forward Diagonal Hatch"
                    picPreview.Image = My.Resources.bmp132
                Case "Backward Diagonal Hatch"
                    picPreview.Image = My.Resources.bmp133
                Case "Cross Hatch"
                    picPreview.Image = My.Resources.bmp134
                Case "Diagonal Cross Hatch"
                    picPreview.Image = My.Resources.bmp135
            End Select
        ElseIf (optDropLine.Checked = True) Then
            picPreview.Image = My.Resources.bmp108
        ElseIf (optSingleColor.Checked = True) Then
            picPreview.Image = My.Resources.bmp110
        End If
	End Sub
End Class
