Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic

Friend Class frmCensusLabels
	Inherits System.Windows.Forms.Form
	
	'******************************************************************************************
	'
	'NAME:				frmCensusLabels
	'				
	'DESCRIPTION:		Creates census labels from the selected thematic layer	
	'					
	'******************************************************************************************
	
	Private m_pMxDoc As IMxDocument
	Private m_pCompLayer As ICompositeLayer
	Private m_colSelectedFields As System.Collections.ArrayList
	Private m_colAvailableFields As System.Collections.ArrayList
	Private m_bDisplayLabels As Boolean
	Private m_bDisplayFieldNames As Boolean
	Private m_sLayerName As String
	Private m_bOk As Boolean
	
	''' <summary>
	''' Must be called before the form loads, since FocusMap is read there.
	''' </summary>
	Public Sub SetProperties(ByRef pMxDoc As IMxDocument)
		m_pMxDoc = pMxDoc
	End Sub
	
	Public Function GetOk() As Boolean
		GetOk = m_bOk
	End Function
	
	Public Property DisplayLabels() As Boolean
		Get
			DisplayLabels = m_bDisplayLabels
		End Get
		Set(ByVal Value As Boolean)
			m_bDisplayLabels = Value
		End Set
	End Property
	
	Public Property DisplayFieldNames() As Boolean
		Get
			DisplayFieldNames = m_bDisplayFieldNames
		End Get
		Set(ByVal Value As Boolean)
			m_bDisplayFieldNames = Value
		End Set
	End Property
	
	Public Property LayerName() As String
		Get
			LayerName = m_sLayerName
		End Get
		Set(ByVal Value As String)
			m_sLayerName = Value
		End Set
	End Property
	
	Public Property AvailableFields() As System.Collections.ArrayList
		Get
			AvailableFields = m_colAvailableFields
		End Get
		Set(ByVal Value As System.Collections.ArrayList)
			m_colAvailableFields = Value
		End Set
	End Property
	
	Public Property SelectedFields() As System.Collections.ArrayList
		Get
			SelectedFields = m_colSelectedFields
		End Get
		Set(ByVal Value As System.Collections.ArrayList)
			m_colSelectedFields = Value
		End Set
	End Property
	
	Public Function GetLabelLayer() As ILayer
		GetLabelLayer = m_pCompLayer
	End Function
	
	Private Sub cboLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboLayers.SelectedIndexChanged
		
		' Only reacts while the combo is visible. Load calls SetLabelLayer itself after filling
		' the list.
		If cboLayers.Visible = True Then
			SetLabelLayer()
			lstSelected.Items.Clear()
			ListFields()
		End If
		
	End Sub
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		Dim lIndex As Integer
		
		' Walks backwards so RemoveAt does not shift the items still to be visited.
		For lIndex = (lstFields.Items.Count - 1) To 0 Step -1
			
			If (lstFields.GetSelected(lIndex)) Then
				
				'Add to other listbox
				lstSelected.Items.Add(GetItemString(lstFields, lIndex))
				
				'Remove from original
				lstFields.Items.RemoveAt(lIndex)
			End If
		Next lIndex
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Hides rather than closes, so the instance and its properties survive for the caller and
		' the next showing.
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Mirror of cmdUp: index 2 becomes 3. This relies on cmdDown being disabled on the last item.
	''' </summary>
	Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
		Dim lIndex As Integer
		Dim sTemp As String
		If lstSelected.SelectedIndex < 0 Then Exit Sub
		
		lIndex = lstSelected.SelectedIndex
		
		sTemp = GetItemString(lstSelected, lIndex)
		
		lstSelected.Items.RemoveAt(lIndex)
		
		lstSelected.Items.Insert(lIndex + 1, sTemp)
		
		lstSelected.SetSelected(lIndex + 1, True)
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		m_bOk = True
		
		If chkDisplayFields.CheckState = System.Windows.Forms.CheckState.Checked Then
			m_bDisplayFieldNames = True
		Else
			m_bDisplayFieldNames = False
		End If
		
		If chkDisplayLabels.CheckState = System.Windows.Forms.CheckState.Checked Then
			m_bDisplayLabels = True
			' The layer name is kept only when labelling is on; otherwise it is empty.
			m_sLayerName = cboLayers.Text
		Else
			m_bDisplayLabels = False
			m_sLayerName = ""
		End If
		
		' Both lists are saved, so the next Load can restore the user's split and order.
		CreateAvailableCollection()
		
		CreateFieldCollection()
		
		Me.Hide()
	End Sub
	
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		Dim lIndex As Integer
		
		' lstFields is sorted, so removed names return in alphabetical order. lstSelected is not
		' sorted, so its order is the order the user set.
		For lIndex = (lstSelected.Items.Count - 1) To 0 Step -1
			
			If (lstSelected.GetSelected(lIndex)) Then
				
				'Add to other listbox
				lstFields.Items.Add(GetItemString(lstSelected, lIndex))
				
				'Remove from original
				lstSelected.Items.RemoveAt(lIndex)
			End If
		Next lIndex
	End Sub
	
	''' <summary>
	''' With multi-select, SelectedIndex is the lowest selected item, so only that item moves. It is
	''' removed and reinserted one place up, e.g. index 2 becomes 1. This relies on cmdUp being
	''' disabled at index 0.
	''' </summary>
	Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
		Dim lIndex As Integer
		Dim sTemp As String
		If lstSelected.SelectedIndex < 0 Then Exit Sub
		
		lIndex = lstSelected.SelectedIndex
		
		sTemp = GetItemString(lstSelected, lIndex)
		
		lstSelected.Items.RemoveAt(lIndex)
		
		lstSelected.Items.Insert(lIndex - 1, sTemp)
		
		lstSelected.SetSelected(lIndex - 1, True)
	End Sub
	
	Private Sub frmCensusLabels_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Reset on every activation, so GetOk is true only if OK was pressed since the form was
		' last shown.
		m_bOk = False
	End Sub
	
	Private Sub frmCensusLabels_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		'Set check mark
		
		If m_bDisplayLabels = True Then
			chkDisplayLabels.CheckState = System.Windows.Forms.CheckState.Checked
		Else
			chkDisplayLabels.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		
		'Set check mark
		
		If m_bDisplayFieldNames = True Then
			chkDisplayFields.CheckState = System.Windows.Forms.CheckState.Checked
		Else
			chkDisplayFields.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		
		'Get layers
		GetLabelLayers()
		
		'Set pointer to label layer
		SetLabelLayer()
		
		'Update list boxes based on current values
		If Not (m_pCompLayer Is Nothing) Then
			' The saved lists are restored when either holds items; otherwise the field list is
			' read again from the layer. AvailableFields and SelectedFields must be assigned
			' before the form loads, because their Count is read here.
			If (m_colAvailableFields.Count > 0) Or (m_colSelectedFields.Count > 0) Then
				AddAvailableFields()
				AddSelectedFields()
			Else
				ListFields()
			End If
		End If
		
	End Sub
	
	Private Sub GetLabelLayers()
		
		'Populate Layer list with the thematic layers in the current map
		
		Dim pMap As IMap
		Dim lIndex As Integer
		Dim iCount As Integer
		Dim iIndex As Integer
		
		pMap = m_pMxDoc.FocusMap
		iCount = 0
		iIndex = 0
		
		For lIndex = 0 To pMap.LayerCount - 1
			
			If TypeOf pMap.Layer(lIndex) Is IGroupLayer Then
				
				cboLayers.Items.Add(pMap.Layer(lIndex).Name)
				
				' iCount is a position in the combo, which counts only group layers, not a map
				' index. For map layers [feature, group A, group B] and m_sLayerName "B", iCount
				' is 1. With no match it stays 0.
				If pMap.Layer(lIndex).Name = m_sLayerName Then
					iCount = iIndex
				End If
				
				iIndex = iIndex + 1
				
			End If
			
		Next lIndex
		
		If iIndex > 0 Then
			cboLayers.SelectedIndex = iCount
		End If
		
	End Sub
	
	Private Sub SetLabelLayer()
		
		' Search for the thematic layer with the desired name
		' and set the label layer
		
		Dim pMap As IMap
		Dim lIndex As Integer
		Dim pGrpLayer As IGroupLayer
		
		pMap = m_pMxDoc.FocusMap
		
		For lIndex = 0 To pMap.LayerCount - 1
			
			If TypeOf pMap.Layer(lIndex) Is IGroupLayer Then
				
				pGrpLayer = pMap.Layer(lIndex)
				
				If cboLayers.Text = pGrpLayer.Name Then
					m_pCompLayer = pGrpLayer
				End If
			End If
			
		Next lIndex
		
		If m_pCompLayer Is Nothing AndAlso pMap.LayerCount > 0 AndAlso TypeOf pMap.Layer(0) Is ICompositeLayer Then
			' If no group layer matches the combo text, the first layer in the map is used
			' instead when it is a composite layer. m_pCompLayer is not cleared first, so a layer matched on an earlier call is
			' kept when nothing matches now.
			m_pCompLayer = pMap.Layer(0)
		End If
		
	End Sub
	
	Private Sub ListFields()
		
		'Lists the fields in the selected layer
		
		Dim lIndex As Integer
		Dim pFeatLayer As IFeatureLayer
		Dim pFeatClass As IFeatureClass
		
		' Field names come from the first sublayer of the group, read as a feature layer.
		pFeatLayer = m_pCompLayer.Layer(0)
		pFeatClass = pFeatLayer.FeatureClass
		
		lstFields.Items.Clear()
		
		'Add names to list box
		For lIndex = 0 To pFeatClass.Fields.FieldCount - 1
			
			'Do not put object ID, geometry or blob fields in the list
			If pFeatClass.Fields.Field(lIndex).Type <> esriFieldType.esriFieldTypeOID And pFeatClass.Fields.Field(lIndex).Type <> esriFieldType.esriFieldTypeGeometry And pFeatClass.Fields.Field(lIndex).Type <> esriFieldType.esriFieldTypeBlob Then
				lstFields.Items.Add((pFeatClass.Fields.Field(lIndex).Name))
			End If
			
		Next lIndex
		
	End Sub
	
	Private Sub frmCensusLabels_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Runs only on a real close; Hide leaves these references in place.
		m_pCompLayer = Nothing
		m_pMxDoc = Nothing
	End Sub
	
	Private Sub CreateFieldCollection()
		
		'Stores fields in the selected listbox in a collection
		
		Dim lIndex As Integer
		
		m_colSelectedFields = New System.Collections.ArrayList
		
		For lIndex = 0 To lstSelected.Items.Count - 1
			m_colSelectedFields.Add(GetItemString(lstSelected, lIndex))
		Next lIndex
		
	End Sub
	
	Private Sub CreateAvailableCollection()
		
		'Stores fields in the available listbox in a collection
		
		Dim lIndex As Integer
		
		m_colAvailableFields = New System.Collections.ArrayList
		
		For lIndex = 0 To lstFields.Items.Count - 1
			m_colAvailableFields.Add(GetItemString(lstFields, lIndex))
		Next lIndex
		
	End Sub
	
	Private Sub lstSelected_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelected.SelectedIndexChanged
		
		'Enable or disable the up, down buttons as appropriate
		
		If lstSelected.SelectedIndex = 0 Then
			cmdUp.Enabled = False
			lstSelected.Focus()
		Else
			cmdUp.Enabled = True
		End If
		
		If lstSelected.SelectedIndex = lstSelected.Items.Count - 1 Then
			cmdDown.Enabled = False
			lstSelected.Focus()
		Else
			cmdDown.Enabled = True
		End If
		
	End Sub
	
	Private Sub AddAvailableFields()
		
		'Adds saved fields to list box
		
		Dim lIndex As Integer
		Dim lObjCount As Integer
		
		'Add available fields to listbox, but only if they exist within the collection
		lstFields.Items.Clear()
		lObjCount = m_colAvailableFields.Count
		
		For lIndex = 0 To lObjCount - 1
			lstFields.Items.Add((m_colAvailableFields.Item(lIndex)))
		Next lIndex
		
	End Sub
	
	Private Sub AddSelectedFields()
		
		'Adds saved fields to list box
		
		Dim lIndex As Integer
		Dim lObjCount As Integer
		
		'Add selected fields to listbox, but only if they exist within the collection
		lstSelected.Items.Clear()
		lObjCount = m_colSelectedFields.Count
		
		For lIndex = 0 To lObjCount - 1
			lstSelected.Items.Add((m_colSelectedFields.Item(lIndex)))
		Next lIndex
		
	End Sub
End Class
