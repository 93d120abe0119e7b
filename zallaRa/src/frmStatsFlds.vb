Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

''' <summary>
''' Dialog for choosing the tracked statistics fields. The caller sets XMLDoc, shows the form, then
''' reads UpdateXML and XMLDoc. The form hides itself rather than closing, so those properties can
''' still be read afterwards.
''' </summary>
Friend Class frmStatsFlds
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' After an OK that changed the fields, this holds the edited working copy rather than the
	''' document that was passed in.
	''' </summary>
	Private m_DocXML As New System.Xml.XmlDocument
	''' <summary>
	''' Working copy cloned on an activation that finds no copy held, and compared with m_DocXML on
	''' OK. Both buttons set it to Nothing.
	''' </summary>
	Private m_TempXML As New System.Xml.XmlDocument
	Private m_bUpdateXML As Boolean

	Public Property XMLDoc() As System.Xml.XmlDocument
		Get
			XMLDoc = m_DocXML
		End Get
		Set(ByVal Value As System.Xml.XmlDocument)
			m_DocXML = Value
		End Set
	End Property

	Public Property UpdateXML() As Boolean
		Get 
			UpdateXML = m_bUpdateXML
		End Get
		Set (Value as Boolean)
			m_bUpdateXML = Value
		End Set
	End Property


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_TempXML = Nothing
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Gathers the checked field names into the working copy. That copy replaces XMLDoc only when
    ''' the two documents differ.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		Dim aFldArray As New System.Collections.ArrayList
        Dim xNode As System.Windows.Forms.TreeNode

		' Only top-level nodes are walked, and nodes tagged "set" are left out of the list.
		For Each xNode In tvwFlds.Nodes
            If xNode.Tag <> "set" Then
                If xNode.Checked Then
                    'add to array
                    aFldArray.Add(xNode.Text)
                End If
            End If
		Next

		' The names go into the working copy, so m_DocXML is still the original when it is
		' compared below.
		Call UpdateVarsXML(m_TempXML, aFldArray)

		'check to see if documnet has changed
		If Not m_TempXML.OuterXml = m_DocXML.OuterXml Then
			' The change test compares the serialized text. UpdateXML stays False when nothing
			' differs.
			m_DocXML = m_TempXML
			m_bUpdateXML = True
		End If
		'set temp XML document
		m_TempXML = Nothing
		'hide window
		Me.Visible = False
	End Sub

	''' <summary>
	''' Activated fires every time the form gains focus. The tree is repopulated only while no working
	''' copy is held, and UpdateXML is reset to False on each activation. A root element with no
	''' children is rejected, no working copy is made, and the form is hidden.
	''' </summary>
	Private Sub frmStatsFlds_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If Not m_DocXML Is Nothing Then
			If Not m_DocXML.DocumentElement.HasChildNodes Then
				MsgBox("XML Document not valid.")
				Me.Visible = False
			ElseIf m_TempXML Is Nothing OrElse Not m_TempXML.HasChildNodes Then
				'if documetent is ok then set temp document to xml doc
				'so any changes made in the window can be checked against the
				'class module XML property
				m_TempXML = m_DocXML.CloneNode(True)
				populateTreeView(tvwFlds, ImageList1, m_DocXML, False)
			End If
		Else
			MsgBox("XML Document not valid.")
		End If
		'default UpdateXML to false
		m_bUpdateXML = False
	End Sub

    ''' <summary>
    ''' The tree allows label editing, but every edit is cancelled here, so field names cannot be
    ''' renamed from the dialog.
    ''' </summary>
    Private Sub tvwFlds_BeforeLabelEdit(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwFlds.BeforeLabelEdit
        Dim Cancel As Boolean = eventArgs.CancelEdit
        Cancel = True
        eventArgs.CancelEdit = Cancel
    End Sub

    ''' <summary>
    ''' Any click on the tree re-checks every top-level node tagged "Required".
    ''' </summary>
    Private Sub tvwFlds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tvwFlds.Click
        Dim iReq As Integer
        Dim aNode As System.Windows.Forms.TreeNode

        iReq = 0
        For Each aNode In tvwFlds.Nodes
            If aNode.Tag = "Required" Then
                aNode.Checked = True
            End If
        Next aNode
    End Sub

	''' <summary>
	''' Keeps parent image keys (Full, Half, Empty) and check states in step with the children, and
	''' keeps required leaves checked. Setting Checked in code raises AfterCheck again, so each
	''' change made here re-enters this handler for that node.
	''' </summary>
	Private Sub tvwFlds_AfterCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles tvwFlds.AfterCheck
		
		Dim aNode As System.Windows.Forms.TreeNode
		Dim cNode As System.Windows.Forms.TreeNode
		Dim sEmpty, sFull, sHalf As String
		Dim bReq As Boolean
		Dim iNumSet As Integer
		Dim iNumNot As Integer
		Dim xNode As System.Windows.Forms.TreeNode
		
		xNode = eventArgs.Node
		bReq = False
		sEmpty = "Empty"
		sFull = "Full"
		sHalf = "Half"
		
		If xNode.GetNodeCount(False) > 0 Then
			'have children
			' A parent set in code by a child's change below leaves the other children as they are.
			If eventArgs.Action = System.Windows.Forms.TreeViewAction.Unknown Then Exit Sub
			If xNode.Checked = True Then
				'always turn all children on
				xNode.ImageKey = sFull
				' Checking a parent checks every child. Each child then re-enters this handler and
				' recomputes the parent.
				cNode = xNode.FirstNode
				While Not cNode Is Nothing
					'set all children on
					If cNode.Checked = False Then
						cNode.Checked = True
					End If
					cNode = cNode.NextNode
				End While
			Else
				'if required child is on don't turn off
				'if other children are on then set to off
				'set parent image to half full
				cNode = xNode.FirstNode
				' iNumSet counts non-required children that were cleared. iNumNot counts required
				' children, which are left on.
				iNumSet = 0
				iNumNot = 0
				If cNode.Tag <> "Required" Then
					If xNode.FirstNode.Checked Then
						xNode.FirstNode.Checked = False
					End If
					iNumSet = iNumSet + 1
				Else
					iNumNot = iNumNot + 1
					bReq = True
				End If
				While Not cNode Is Nothing 
					If cNode.Tag <> "Required" Then
						'set all children off
						If cNode.Checked Then cNode.Checked = False
						iNumSet = iNumSet + 1
					Else
						bReq = True
						iNumNot = iNumNot + 1
					End If							
					cNode = cNode.NextNode
				End While
				
				' A parent with only required children shows Full, one with some required children
				' shows Half, and one with none shows Empty. The parent itself stays unchecked in
				' every case.
				If bReq Then
					If iNumSet = 0 Then
						xNode.ImageKey = sFull
					Else
						xNode.ImageKey = sHalf
					End If
				Else
					xNode.ImageKey = sEmpty
				End If
			End If
		Else
			'does not have children
			'if to on, set to on
			'set parent node to half full or full
			'if not check children - if required
			'if all children are now not checked
			'set parent unchecked
			If xNode.Tag = "Required" Then
				' Unchecking a required leaf is undone at once. The reassignment re-enters this
				' handler with Checked True.
				If xNode.Checked = False Then
					xNode.Checked = True
				End If
			End If

			'check children of parent
			'set parent image
			aNode = xNode.Parent
			
			' A top-level leaf has no parent image to update.
			If Not aNode Is Nothing Then
				Dim bFull As Boolean = True
				Dim bEmpty As Boolean = True

				If aNode.Checked Then
					bEmpty = False
				Else
					bFull = False
				End If
				
				bEmpty = True
				cNode = aNode.FirstNode
				While Not cNode Is Nothing
					If cNode.Checked Then
						bEmpty = False
						Exit While
					End If
					cNode = cNode.NextNode
				End While

				bFull = True
				cNode = aNode.FirstNode
				While Not cNode Is Nothing
					If cNode.Checked = False Then
						bFull = False
						Exit While
					End If
					cNode = cNode.NextNode
				End While

				If bFull = False Then
					cNode = aNode.FirstNode
					While Not cNode Is Nothing
						If cNode.Checked = True Then
							bEmpty = False
							Exit While
						End If
						cNode = cNode.NextNode
					End While
				Else
					bEmpty = False
				End If

				' Only a full set of children leaves the parent checked; Empty and Half differ
				' only by image. Changing aNode.Checked raises AfterCheck for the parent, which
				' runs the branch above for it.
				If bFull Then
					aNode.ImageKey = sFull
					If Not aNode.Checked Then
						aNode.Checked = True
					End If
				ElseIf bEmpty Then
					aNode.ImageKey = sEmpty
					If aNode.Checked Then
						aNode.Checked = False
					End If
				Else
					If aNode.Checked Then
						aNode.Checked = False
					End If
					aNode.ImageKey = sHalf
				End If
			End If
		End If
	End Sub

End Class
