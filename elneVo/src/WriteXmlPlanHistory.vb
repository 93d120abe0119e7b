' Appends a timestamped "Action" element recording a plan operation to a plan's XML history. The
' history is either a string property on a plan object or a History element in an XML file on
' disk. LogPlanAction loads the history into the module-level XmlDocument and stores the action
' kind and extra text in module fields. CreateActionNode builds the element from those fields,
' PurgeActionNodes removes attribute-less children of the history node, and the result is written
' back. The helpers read oDom and oNodeList, so they work only while LogPlanAction has them set.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports esriDistGenPlan
Imports Microsoft.VisualBasic.Compatibility.VB6

Module WriteXmlPlanHistory
	' keep track of current plan action

	Public Enum dxPlanHistory
		''' <summary>
		''' The first two members are numbered explicitly; the rest continue at 3 through 7.
		''' </summary>
		dxActionCreatePlan = 1
		dxActionOpenPlan = 2
		dxActionRetrievePlan
		dxActionStorePlan
		dxActionModifyPlan
		dxActionCreateNewVersion
		dxActionArchivePlan
	End Enum
	Private m_TimeStamp As String
	Private m_ActionText As String
	Private m_FullName As String
	Private m_OptionalText As String
	''' <summary>
	''' LogPlanAction sets this and m_OptionalText before CreateActionNode reads them to build the
	''' description.
	''' </summary>
	Private m_ActionEnum As dxPlanHistory
	''' <summary>
	''' These hold the document and history node list during one LogPlanAction call and are cleared
	''' to Nothing after it succeeds.
	''' </summary>
	Private oDom As XmlDocument
	Private oNodeList As XmlNodeList
	Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DatabaseManager\dbmdist\WriteXmlPlanHistory.bas"
	' ********************************************************************************************************
	' DxLog and Related Core
	' ********************************************************************************************************
	Public Function LogPlanAction(ByRef dxAction As dxPlanHistory, ByRef plan_ref As Object, Optional ByRef optional_text As String = "") As Boolean
		Try
			' Every early exit leaves the result False; it becomes True only after the history has
			' been written back.
			LogPlanAction = False

			m_ActionEnum = dxAction
			m_OptionalText = optional_text

			oDom = New XmlDocument
			' Stops DTDs and external entities in the loaded XML from being fetched.
			oDom.XmlResolver = Nothing

			Dim planObj As IPlanProperties

			Dim xmlPath As String
			Dim planName As String

			' An object reference is treated as a plan object with a History string; a numeric
			' value matches the empty branch, changes nothing and still returns True.
			If IsReference(plan_ref) Then
				'Setting plan object
				planObj = CType(plan_ref, IPlanProperties)
				'Loadxml uses a text string to load up the xml object
				Try
					oDom.LoadXml(planObj.History)
				Catch ex As Exception
					MsgBox("Error: Unable to load history node from Plan Object", MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
					GoTo ExitFunction
				End Try

				oNodeList = oDom.ChildNodes
				If oNodeList Is Nothing Then
					MsgBox("Error: Unable to open history node from Plan Object", MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
					GoTo ExitFunction
				End If

				oNodeList.Item(0).AppendChild(CreateActionNode)
				PurgeActionNodes()

				'Saving xml obj to plan object
				planObj.History = oNodeList.Item(0).OuterXml
			ElseIf IsNumeric(plan_ref) Then
			Else
				planName = CStr(plan_ref)
				' An archive action passes a full file path, while other actions pass a plan name
				' that GetXmlPath resolves under g_PlanHome.
				If dxAction = dxPlanHistory.dxActionArchivePlan Then
					xmlPath = planName
				Else
					xmlPath = GetXmlPath(planName)
				End If

				Try
					oDom.Load(xmlPath)
				Catch ex As Exception
					MsgBox("Error: Unable to load xml file " + xmlPath, MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
					GoTo ExitFunction
				End Try

				' The new action goes under the first History element found anywhere below the
				' root.
				oNodeList = oDom.DocumentElement.GetElementsByTagName("History")

				If oNodeList Is Nothing Then
					MsgBox("Error: Unable to open history node in " + xmlPath, MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
					GoTo ExitFunction
				End If

				oNodeList.Item(0).AppendChild(CreateActionNode)
				PurgeActionNodes()
				' Overwrites the source file in place.
				oDom.Save(xmlPath)
			End If

			oDom = Nothing
			oNodeList = Nothing
			LogPlanAction = True
		Catch ex As Exception
			MsgBox("Error in LogPlanAction. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Log Plan Action")
			Exit Function
		End Try

ExitFunction:
		Exit Function
	End Function

	Private Sub PurgeActionNodes()
		On Error GoTo ErrorHandler
		Dim i As Integer
		Dim oParent, oNode As XmlNode
		Dim oNodes As XmlNodeList
		oParent = oNodeList.Item(0)
		oNodes = oParent.ChildNodes
		' i advances only when a node is kept, because RemoveChild shifts later siblings down in
		' the live list. For example, with children [A with attributes, E without, B with
		' attributes], A is kept and i becomes 1. E is then removed and B moves to index 1, where
		' it is checked and kept.
		While i < oNodes.Count
			oNode = oNodes.Item(i)
			If Not (oNode Is Nothing) Then
				If oNode.Attributes.Count = 0 Then
					oParent.RemoveChild(oNode)
				Else
					i = i + 1
				End If
			Else
				i = i + 1
			End If
		End While
		Exit Sub

ErrorHandler:
		MsgBox("Error in PurgeActionNodes. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Purge Node")
		Exit Sub
	End Sub

	Private Function CreateActionNode() As XmlNode
		On Error GoTo ErrorHandler

		Dim NewNode As XmlNode
		Dim newAttribute As XmlAttribute

		Select Case m_ActionEnum
			Case dxPlanHistory.dxActionCreatePlan
				m_ActionText = "Created Plan"
			Case dxPlanHistory.dxActionOpenPlan
				m_ActionText = "Opened Plan"
			Case dxPlanHistory.dxActionRetrievePlan
				m_ActionText = "Retrieved Plan"
			Case dxPlanHistory.dxActionStorePlan
				m_ActionText = "Stored Plan"
			Case dxPlanHistory.dxActionModifyPlan
				m_ActionText = "Modified Plan"
			Case dxPlanHistory.dxActionCreateNewVersion
				m_ActionText = "Created new version"
			Case dxPlanHistory.dxActionArchivePlan
				m_ActionText = "Plan Archived"
		End Select

		' The VB6 named formats give the short date and long time as the system locale sets them.
		m_TimeStamp = VB6.Format(Now, "ddddd ttttt")
		m_FullName = g_DxUserInfo.FullName

		Dim sDesc As String
		' With optional text "district 4" and a modify action, the description becomes "Modified
		' Plan district 4".
		If m_OptionalText = "" Then
			sDesc = m_ActionText
		Else
			sDesc = m_ActionText & " " & m_OptionalText
		End If

		' create the Action node
		NewNode = oDom.CreateElement("Action")
		' add the timestamp, username and a description of the action
		newAttribute = oDom.CreateAttribute("time_stamp")
		newAttribute.Value = m_TimeStamp
		NewNode.Attributes.Append(newAttribute)
		newAttribute = oDom.CreateAttribute("user")
		newAttribute.Value = m_FullName
		NewNode.Attributes.Append(newAttribute)
		newAttribute = oDom.CreateAttribute("desc")
		newAttribute.Value = sDesc
		NewNode.Attributes.Append(newAttribute)
		CreateActionNode = NewNode
		Exit Function

ErrorHandler:
		MsgBox("Error in CreateActionNode. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Create Node")
		Exit Function

	End Function

	Private Function GetXmlPath(ByRef PlanName As String) As String
		On Error GoTo ErrorHandler
		Dim PlanFilePath As String
		PlanFilePath = g_PlanHome & "\" & PlanName & ".xml"
		' A missing file only triggers a warning; the path is still returned, so the Load in
		' LogPlanAction then fails and shows its own message.
		If Not (File.Exists(PlanFilePath)) Then
			MsgBox("Error: Unable to locate " & PlanFilePath, MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
		End If
		GetXmlPath = PlanFilePath
		Exit Function

ErrorHandler:
		MsgBox("Error in GetXmlPath. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Get XML Path")
		Exit Function
	End Function

End Module
