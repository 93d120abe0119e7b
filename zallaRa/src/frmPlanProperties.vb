' Shows and edits a districting plan's properties in an ArcMap dialog. On load the form gets the
' plan object from the districting extension and parses the plan's variable-set XML into m_DocXML.
' InitializePropertyForm then fills the labels, text boxes, history grid and checklist of optional
' variables. Text edits set m_bPropModified, and changes to the optimal value or the variable
' checks also set m_bXMLModified. OK and Apply validate the input, write check states into
' m_DocXML with UpdateXML, and copy the form into the plan with UpdatePlanProps. Cancel and
' closing hide the form and reload it from the plan.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports System.Xml

Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.esriSystem.UID
Imports elneVo
Imports ESRI.ArcGIS.ArcMapUI

Friend Class frmPlanProperties
    Inherits System.Windows.Forms.Form
    ' VARIABLES
    Private m_pPlanProps As IPlanProperties      ' Property Object
    ''' <summary>
    ''' Raw variable-set XML as read from the plan on load. It is kept beside the parsed copy in
    ''' m_DocXML.
    ''' </summary>
    Private m_sVarsXML As String

    ''' <summary>
    ''' Working copy of the variable sets. UpdateXML edits the status and sqlpart attributes here,
    ''' and UpdatePlanProps writes its OuterXml back to the plan only when m_bXMLModified is set.
    ''' </summary>
    Private m_DocXML As XmlDocument

    Private m_pApp As IApplication             ' ArcMap application instance
    Private m_pUserVarXML As XmlDocument

    Private m_pDxExtension As IDxExtension

    Private m_pPlanWS As PlanWorkspace


    ' Flag to determine if the form has been modified
    Private m_bPropModified As Boolean
    ''' <summary>
    ''' m_bPropModified gates any write to the plan. m_bXMLModified also forces the variable XML to
    ''' be saved and the stats view to be rebuilt. Cancel and FormClosed reset both flags.
    ''' </summary>
    Private m_bXMLModified As Boolean
    Private m_pXMLComment As XmlDocument

    'Holds original selection of featuures
    Private m_ArrOriginalFlds As Integer()
    ''' <summary>
    ''' Parallel arrays of 1/0 check states, one slot per var element. The Original array is filled
    ''' when the checklist is built and the Current array when UpdateXML reads it back. Any slot
    ''' that differs marks both modified flags.
    ''' </summary>
    Private m_ArrCurrentFlds As Integer()


    ' PROPERTIES
    Public Property AppCurrent() As IApplication
        Get
            ' Must be set before the form loads, because ReturnPlanObject and the extension lookup
            ' in Load both go through this application.
            Return m_pApp
        End Get
        Set(ByVal value As IApplication)
            m_pApp = value
        End Set
    End Property

    ' Clears the checkbox array of selected variables
    Private Sub cmdUncheckAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUncheckAll.Click
        Dim i As Integer
        ' Only the optional variables listed in lsCurrFlds are affected. The universe, target and
        ' deviation variables are not in the list, so they keep their state.
        For i = 0 To lsCurrFlds.Items.Count - 1
            lsCurrFlds.SetItemChecked(i, False)
        Next i
    End Sub

    Private Sub frmPlanProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Create a new XML document to hold the variable definitions
        m_DocXML = New XmlDocument
        ' With no resolver, no external DTDs or entities are fetched while the plan XML is parsed.
        m_DocXML.XmlResolver = Nothing
        'Pass dialog the plan object
        'Get the plan object
        m_pPlanProps = ReturnPlanObject()

        If Not (m_pPlanProps Is Nothing) Then
            m_sVarsXML = m_pPlanProps.VarSetsXml
            ' The XML must be parsed before InitializePropertyForm runs, since populateFldListBox
            ' builds the checklist from m_DocXML.
            m_DocXML.LoadXml(m_sVarsXML)
            InitializePropertyForm()

            'Value object from the Data source extension
            m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)

            ' The workspace is needed later by OK and Apply to rebuild the stats view. If it is
            ' Nothing, they only show a message.
            m_pPlanWS = m_pDxExtension.PlanWorkspace

        Else
            MsgBox("Error getting Plan properties.")
        End If

    End Sub

    Private Sub frmPlanProperties_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        ' Closing hides the form and refills it from the plan, so unsaved edits are dropped. The
        ' Cancel value is handed back unchanged.
        Me.Visible = False

        If Not (m_pPlanProps Is Nothing) Then
            InitializePropertyForm()
        End If

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmPlanProperties_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Releases every plan and application reference and clears both flags, so a later load
        ' starts from nothing.
        m_pApp = Nothing
        m_pPlanProps = Nothing
        m_DocXML = Nothing
        m_pDxExtension = Nothing
        m_pPlanWS = Nothing

        m_bPropModified = False
        m_bXMLModified = False

    End Sub

    Private Sub InitializePropertyForm()

        lblPlanName.Text = "Plan Name: " & m_pPlanProps.PlanName
        lblPlanID.Text = "Plan ID: " & m_pPlanProps.PlanID
        lblPlanTable.Text = "Plan Table: " & m_pPlanProps.PlanTable
        lblPlanGeogTable.Text = "Plan Geography Table " & m_pPlanProps.PlanGeogTable
        lblNumDistricts.Text = "Number of Districts: " & m_pPlanProps.NumDistricts
        lblDistrictCaption.Text = "District Caption: " & m_pPlanProps.DistrictCaption
        lblCurDistrict.Text = "Current District Number: " & m_pPlanProps.CurrentDistrictNumber
        lblTotalPop.Text = "Total Population: " & m_pPlanProps.TotalPop
        ' The optimal value goes into an editable box, unlike the read-only labels, because OK and
        ' Apply validate it and write it back.
        txtIdealPop.Text = m_pPlanProps.IdealPop
        lblPlanWS.Text = "Plan Workspace: " & m_pPlanProps.PlanWorkspacePath

        lblCensusGeogID.Text = "Source Geography ID: " & m_pPlanProps.CensusGeogID
        lblCensusGeogName.Text = "Source Geography Name: " & m_pPlanProps.CensusGeogName
        lblCensusGeogTable.Text = "Source Geography Table: " & m_pPlanProps.CensusGeogTable
        txtSGDesc.Text = m_pPlanProps.CensusGeogDesc

        ' Geography type 1 means the plan has a separate source-attribute table, so its labels are
        ' shown. UpdateXML uses the same test to pick the table for the deviation SQL.
        If m_pPlanProps.CensusGeogType = 1 Then

            lblCensusAttributeID.Visible = True
            lblCensusAttributeName.Visible = True
            lblCensusAttributeTable.Visible = True
            lblSADesc.Visible = True
            txtSADesc.Visible = True
            lblCensusAttributeID.Text = "Source Attribute ID: " & m_pPlanProps.CensusAttrID
            lblCensusAttributeName.Text = "Source Attribute Name: " & m_pPlanProps.CensusAttrName
            lblCensusAttributeTable.Text = "Source Attribute Table: " & m_pPlanProps.CensusAttrTable
            txtSADesc.Text = m_pPlanProps.CensusAttrDesc
        Else
            lblCensusAttributeID.Visible = False
            lblCensusAttributeName.Visible = False
            lblCensusAttributeTable.Visible = False
            lblSADesc.Visible = False
            txtSADesc.Visible = False

        End If

        txtCreateDate.Text = m_pPlanProps.DateCreated
        txtUserName.Text = m_pPlanProps.UserName
        txtUserAddress.Text = m_pPlanProps.UserAddress
        txtUserOrg.Text = m_pPlanProps.UserOrg
        txtUserEmail.Text = m_pPlanProps.UserEmail
        txtUserPhone.Text = m_pPlanProps.UserPhone
        txtUserFax.Text = m_pPlanProps.UserFax

        Dim arrSplit As Object
        ' Loop through the array to add individual lines to the
        ' textbox, delimited by the return char.
        Dim sAns As String
        Dim i As Object
        Dim sVar As String

        ' Stored comments separate lines with a line feed. An empty comment leaves the box
        ' untouched.
        If Len(m_pPlanProps.Comments) > 0 Then
            ' Split the text box into an array, delimited
            ' by the vb line break char( Chr(10) vbcrlf )
            arrSplit = Split(m_pPlanProps.Comments, vbLf)

            ' A single line (upper bound 0) is shown exactly as stored, with no trimming.
            If UBound(arrSplit) = 0 Then
                txtComments.Text = m_pPlanProps.Comments
            Else

                ' Lines are rejoined with CRLF so the multiline box shows them on separate lines.
                ' Breaks go only between lines, not after the last.
                For i = 0 To UBound(arrSplit)
                    ' A carriage return left over from CRLF text is removed, and each line is
                    ' trimmed. For example, "a\r\nb" becomes "a" and "b", which are rejoined as
                    ' "a" + vbNewLine + "b".
                    sVar = Trim(Replace(arrSplit(i), vbCr, ""))
                    If i > 0 Then sAns = sAns & vbNewLine
                    sAns = sAns & sVar
                Next
                txtComments.Text = sAns

            End If
        End If

        ' When the universe and target fields are the same, a separate optimal-value label would
        ' repeat the universe label, so it is hidden.
        If m_pPlanProps.UniverseFieldName = m_pPlanProps.TargetFieldName Then
            lblOptiFld.Visible = False
        Else
            lblOptiFld.Visible = True
            lblOptiFld.Text = "Optimal Value Field: " & m_pPlanProps.TargetFieldName
        End If

        FillCommentsHistory()
        'Summary fields, it should always show target field, universe field, and target_dev
        lblUnivFld.Text = "Universe Field: " & m_pPlanProps.UniverseFieldName
        ' The deviation variable is always named after the target field plus "_DEV". For example,
        ' target POP gives POP_DEV, which populateFldListBox excludes from the checklist.
        lblDevFld.Text = "Deviation Field: " & m_pPlanProps.TargetFieldName & "_DEV"

        'Populate the check list box
        Call populateFldListBox()
    End Sub

    Private Sub FillCommentsHistory()

        ' Load history section with latest data
        Dim pHistoryXML As XmlDocument
        ' The grid is reset before the history XML is parsed. populateGrid then sets the final row
        ' and column counts.
        SetupGrid(FgrdHistory)

        pHistoryXML = New XmlDocument
        pHistoryXML.XmlResolver = Nothing
        pHistoryXML.LoadXml(m_pPlanProps.History)

        ' Each "Action" element in the plan's history becomes one grid row.
        populateGrid(FgrdHistory, pHistoryXML, "Action")
        pHistoryXML = Nothing
    End Sub

    ''' <summary>
    ''' Adds or updates a CUSTOM variable in the "Custom Variables" set of m_pUserVarXML. The name
    ''' is upper-cased both for the lookup and for storage. In replace mode the existing var with
    ''' that name is edited in place; otherwise a new var element is appended. Returns False with a
    ''' message only when the set is missing. UpdateMainXML later copies the set into m_DocXML.
    ''' </summary>
    Public Function InsertUserVarNode(ByVal sName As String, ByVal sLongName As String, ByVal sDefinition As String, ByVal sDescription As String, ByVal bReplace As Boolean) As Boolean

        Dim pNode As Object
        Dim pList As XmlNodeList
        Dim pParentNode As Object
        Dim sSQL As String

        pList = m_pUserVarXML.DocumentElement.SelectNodes(".//set[@name='Custom Variables']")
        If pList.Count > 0 Then

            pParentNode = pList.Item(0)
            ' Get the node and set the attributes
            If bReplace = True Then
                ' Replace mode expects a var with this upper-cased name to exist, because the
                ' first match is edited directly.
                pList = m_pUserVarXML.DocumentElement.SelectNodes(".//var[@name='" & UCase(sName) & "']")
                pNode = pList.Item(0)
            Else
                pNode = m_pUserVarXML.CreateElement("var")
            End If
            ' The definition is turned into a SQL select term (see ReturnSQL). It is stored as
            ' sqlpart, next to the raw definition.
            sSQL = ReturnSQL(UCase(sName), sDefinition)

            pNode.setAttribute("name", UCase(sName))

            pNode.setAttribute("type", "CUSTOM")

            pNode.setAttribute("optional", "Y")

            pNode.setAttribute("status", "ON")

            pNode.setAttribute("longname", sLongName)

            pNode.setAttribute("definition", sDefinition)

            pNode.setAttribute("sqlpart", sSQL)

            pNode.setAttribute("description", sDescription)

            If bReplace = False Then
                pParentNode.appendChild(pNode)
            End If
            ' The whole set is switched ON whenever a variable is added or replaced.
            pParentNode.setAttribute("status", "ON")
        Else
            MsgBox("Custom Variables set not found")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a new XmlDocument and loads it from tData with Load, so tData is read as a file path
    ''' or URI, not as XML text. Load failures are caught inside, and the document is returned
    ''' either way.
    ''' </summary>
    Private Function LoadXML(ByRef tData As String) As XmlDocument
        ' Purpose   :   Uses an XmlDocument to load in a data

        Try
            Dim XmlDoc As XmlDocument
            XmlDoc = New XmlDocument
            XmlDoc.XmlResolver = Nothing

            Try
                XmlDoc.Load(tData)
            Catch
                MsgBox(vbCrLf)
            End Try

            LoadXML = XmlDoc
        Catch
            MsgBox("LoadXML " & Err.Number & " " & Err.Source & " " & Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Wraps each bracketed field in sum() and rounds the result to two places. For example, name X
    ''' with definition "[A]+[B]" gives "round(sum(A)+sum(B),2) as X".
    ''' </summary>
    Private Function ReturnSQL(ByVal sName As String, ByVal sDef As String) As String

        Dim sTempSQL As String
        sTempSQL = Replace(sDef, "[", "sum(")
        sTempSQL = Replace(sTempSQL, "]", ")")
        ReturnSQL = "round(" & sTempSQL & ",2) as " & sName

    End Function

    ''' <summary>
    ''' Replaces the "Custom Variables" set in m_DocXML with a copy of the same set from
    ''' m_pUserVarXML. Nothing happens if the set is missing from either document.
    ''' </summary>
    Private Sub UpdateMainXML()

        Dim pNewNode As Object
        Dim pDocNode As Object
        Dim pList As XmlNodeList

        pList = m_pUserVarXML.DocumentElement.SelectNodes(".//set[@name='Custom Variables']")

        If pList.Count > 0 Then
            ' A deep import is needed because the node belongs to a different XmlDocument than
            ' m_DocXML.
            pNewNode = m_DocXML.ImportNode(pList.Item(0), True)

            pList = m_DocXML.DocumentElement.SelectNodes(".//set[@name='Custom Variables']")
            If pList.Count > 0 Then
                pDocNode = pList.Item(0)
                ' Replacing in the parent keeps the set at its original position among its
                ' siblings.
                pDocNode.ParentNode.ReplaceChild(pNewNode, pDocNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expects the date and optimal-value boxes to be validated already, as OK and Apply do first,
    ''' because CDbl and CDate throw on bad text.
    ''' </summary>
    Private Sub UpdatePlanProps()
        If m_bXMLModified = True Then
            ' The full XML is serialized back only when variables or the optimal value changed.
            m_pPlanProps.VarSetsXml = m_DocXML.OuterXml
        End If

        m_pPlanProps.IdealPop = CDbl(txtIdealPop.Text)

        m_pPlanProps.DateCreated = CDate(txtCreateDate.Text)
        m_pPlanProps.UserName = txtUserName.Text
        m_pPlanProps.UserAddress = txtUserAddress.Text
        m_pPlanProps.UserOrg = txtUserOrg.Text
        m_pPlanProps.UserEmail = txtUserEmail.Text
        m_pPlanProps.UserPhone = txtUserPhone.Text
        m_pPlanProps.UserFax = txtUserFax.Text
        m_pPlanProps.Comments = txtComments.Text

    End Sub

    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged

        ' Stores the index of the tab chosen last in a static variable that keeps its value
        ' between calls.
        Static LastTab As Short = SSTab1.SelectedIndex
        LastTab = SSTab1.SelectedIndex

    End Sub

    Private Sub tvwFlds_BeforeLabelEdit(ByRef Cancel As Short)
        Cancel = True
    End Sub

    Private Sub txtComments_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComments.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtCreateDate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCreateDate.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtCreateName_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtCreateOrg_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtHistory_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtIdealPop_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIdealPop.TextChanged
        ' The optimal value is embedded in the deviation variable's sqlpart, so changing it also
        ' marks the XML as changed.
        m_bPropModified = True
        m_bXMLModified = True
    End Sub

    Private Sub txtSubmitAddress_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitDate_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitEmail_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitFax_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitName_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitOrg_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtSubmitPhone_Change()
        m_bPropModified = True
    End Sub

    Private Sub txtIdealPop_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtIdealPop.KeyPress

        ' Only backspace (8), the digits 0-9 (48-57) and delete (127) are let through. Any other
        ' key, such as "." or "-", becomes character 0 and is marked handled. Typed values are
        ' therefore non-negative whole numbers.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            ' backspace, 0-9, delete
            Case 8, 48 To 57, 127
            Case Else
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtUserAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserAddress.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtUserEmail_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserEmail.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtUserFax_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserFax.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtUserName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtUserOrg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserOrg.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub txtUserPhone_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserPhone.TextChanged
        m_bPropModified = True
    End Sub

    Private Sub cmdAdd_Click()
    End Sub

    Private Sub cmdDelete_Click()
    End Sub

    Private Sub cmdEdit_Click()
    End Sub

    Private Sub SetupGrid(ByRef fgrd As System.Windows.Forms.DataGridView)
        fgrd.ColumnCount = 4
    End Sub

    ''' <summary>
    ''' Fills the grid from every sNodeName element in pXML. Row 0 holds the caption row, because
    ''' both built-in header bands are hidden. Rows 1..n take the user, desc and time_stamp
    ''' attributes of the matching elements, in document order.
    ''' </summary>
    Private Sub populateGrid(ByRef fgrd As System.Windows.Forms.DataGridView, ByRef pXML As XmlDocument, ByVal sNodeName As String)
        Dim pList As XmlNodeList
        Dim pArrayList As New ArrayList
        Dim lAttr As Integer
        Dim sTemp As Object
        Dim i As Integer

        pArrayList.Add("user")
        pArrayList.Add("desc")
        pArrayList.Add("time_stamp")
        'Delete all the rows in the grid
        pList = pXML.GetElementsByTagName(sNodeName)

        ' One extra row holds the captions. For example, three Action elements give four rows.
        fgrd.RowCount = pList.Count + 1
        fgrd.ColumnCount = 3
        fgrd.Rows(0).Cells(0).Value = "User Name"
        fgrd.Rows(0).Cells(1).Value = "Description"
        fgrd.Rows(0).Cells(2).Value = "Time Stamp"

        fgrd.RowHeadersVisible = False
        fgrd.ColumnHeadersVisible = False
        If pList.Count > 0 Then

            For i = 1 To fgrd.RowCount - 1
                ' Grid row i shows element i-1, because row 0 holds the captions.
                sTemp = pList.Item(i - 1)
                For lAttr = 0 To 2
                    If Not IsDBNull(sTemp.getAttribute(pArrayList.Item(lAttr))) Then
                        fgrd.Rows(i).Cells(lAttr).Value = sTemp.getAttribute(pArrayList.Item(lAttr))
                    End If
                Next lAttr
            Next i
        End If
        Exit Sub
    End Sub

    Private Sub AddNode(ByRef pXML As XmlDocument, ByRef sAppendString As Object)
    End Sub

    Private Sub PurgeOldComments(ByRef pXML As XmlDocument)
    End Sub

    ''' <summary>
    ''' Builds the checklist of optional variables from the var elements under the first "vars"
    ''' node. The universe, target and target_DEV variables are skipped. Each kept variable is
    ''' checked if its status is "ON", ignoring case. The original states are recorded in
    ''' m_ArrOriginalFlds.
    ''' </summary>
    Private Sub populateFldListBox()

        Dim pList As XmlNodeList
        Dim i As Integer
        Dim sName As String
        Dim sStatus As String
        Dim pNode As XmlElement
        Dim lDeltaCnt As Short

        ' lDeltaCnt is the number of fixed variables in front of the optional ones: two when the
        ' universe and target fields are the same (universe and _DEV), otherwise three.
        If (m_pPlanProps.UniverseFieldName = m_pPlanProps.TargetFieldName) Then
            lDeltaCnt = 2
        Else
            lDeltaCnt = 3
        End If

        Dim pParentNode As XmlElement

        pList = m_DocXML.GetElementsByTagName("vars", "")
        If pList.Count > 0 Then

            pParentNode = pList.Item(0)
            pList = pParentNode.GetElementsByTagName("var", "")

            If pList.Count > 0 Then
                ' Both arrays are sized to all var elements, including the fixed ones, so
                ' UpdateXML can index them by list position.
                ReDim m_ArrOriginalFlds(pList.Count - 1)
                ReDim m_ArrCurrentFlds(pList.Count - 1)
                lsCurrFlds.Items.Clear()
                For i = 0 To pList.Count - 1
                    pNode = pList.Item(i)
                    sName = pNode.Attributes("name").Value
                    sStatus = pNode.Attributes("status").Value
                    If UCase(sName) <> UCase(m_pPlanProps.UniverseFieldName) And UCase(sName) <> UCase(m_pPlanProps.TargetFieldName & "_DEV") And UCase(sName) <> UCase(m_pPlanProps.TargetFieldName) Then

                        If UCase(sStatus) = "ON" Then
                            lsCurrFlds.Items.Add(sName)
                            ' The checklist index is the var index minus lDeltaCnt. This assumes
                            ' the fixed variables come first. For example, with lDeltaCnt 3, the
                            ' var at index 3 is item 0 and the var at index 5 is item 2.
                            m_ArrOriginalFlds(i - lDeltaCnt) = 1
                            lsCurrFlds.SetItemChecked(i - lDeltaCnt, True)
                        Else
                            lsCurrFlds.Items.Add(sName)
                            m_ArrOriginalFlds(i - lDeltaCnt) = 0
                            lsCurrFlds.SetItemChecked(i - lDeltaCnt, False)
                        End If
                    End If
                Next i

            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the form's choices back into m_DocXML. It rebuilds the deviation SQL from the target
    ''' field and the optimal value, sets each optional var's status from its checkbox, and raises
    ''' both modified flags if any check differs from its loaded state.
    ''' </summary>
    Private Sub UpdateXML()

        Dim i As Integer
        Dim pList As XmlNodeList
        Dim pElement As XmlElement
        ' Locate the vars node
        Dim sUnivFld As String
        Dim sTable As String
        Dim sSQLPart As String
        Dim sVarIndex As Int16
        Dim lOffset As Int16

        ' Although named for the universe field, this holds the target field, which is the column
        ' the deviation is measured against.
        sUnivFld = m_pPlanProps.TargetFieldName

        If m_pPlanProps.CensusGeogType = 1 Then
            sTable = m_pPlanProps.CensusAttrTable
        ElseIf m_pPlanProps.CensusGeogType = 2 Then
            sTable = m_pPlanProps.CensusGeogTable
        Else
            ' Only a message is shown, and the SQL below is still built.
            MsgBox("Source geography type is not set correctly.", vbInformation, "Building XML for the variables.")
        End If

        ' The deviation SQL is the target total minus the optimal value. For example, table T,
        ' field POP and value 1000 give "(SUM([T].[POP])) - 1000". The invariant culture keeps a
        ' period as the decimal mark, whatever the regional settings.
        sSQLPart = "(SUM([" & sTable & "].[" & sUnivFld & "])) - " & CDbl(txtIdealPop.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' sVarIndex points at the deviation variable that gets the new sqlpart, and lOffset is the
        ' first optional variable. Both follow the same fixed-variable layout as lDeltaCnt in
        ' populateFldListBox.
        If m_pPlanProps.UniverseFieldName = m_pPlanProps.TargetFieldName Then
            sVarIndex = 1
            lOffset = 2
        Else
            sVarIndex = 2
            lOffset = 3
        End If



        ' Loop through the variables, set the mode and displayorder attributes
        ' in the main xml doc.
        ' Locate the vars node
        pList = m_DocXML.GetElementsByTagName("vars")

        If Not (pList Is Nothing) Then
            If pList.Count > 0 Then
                pElement = pList.Item(0)
                pList = pElement.GetElementsByTagName("var")
                pElement = pList.Item(sVarIndex)
                pElement.Attributes("sqlpart").Value = sSQLPart
                For i = lOffset To pList.Count - 1
                    pElement = pList.Item(i)
                    ' Checklist item i-lOffset is matched to var i, mirroring the index mapping
                    ' used when the list was filled.
                    If lsCurrFlds.GetItemChecked(i - lOffset) = True Then
                        m_ArrCurrentFlds(i - lOffset) = 1
                        pElement.Attributes("status").Value = "ON"
                    Else
                        m_ArrCurrentFlds(i - lOffset) = 0
                        pElement.Attributes("status").Value = "OFF"
                    End If
                Next i
            End If

            ' The first difference is enough to decide that the XML and the plan must be saved.
            For i = 0 To UBound(m_ArrCurrentFlds)
                If m_ArrCurrentFlds(i) <> m_ArrOriginalFlds(i) Then
                    m_bXMLModified = True
                    m_bPropModified = True
                    Exit For
                End If
            Next

        End If

    End Sub

    Private Sub DisplayCaption()
        ' Purpose: The create of the caption for each window depends
        '          on the lSuffix of the window
        m_pApp.Caption = "Plan:  " & m_pPlanProps.CensusGeogName & "     (Optimal Value: " & m_pPlanProps.IdealPop & ")"
    End Sub

    Private Sub cmdCheckAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckAll.Click

        'Sets all values in the optional variable listbox to 
        'checked
        Dim i As Integer
        For i = 0 To lsCurrFlds.Items.Count - 1
            lsCurrFlds.SetItemChecked(i, True)
        Next i
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim sCaption As String

        sCaption = "Plan Properties"

        ' Any runtime error, such as a conversion failure in CDbl or CDate, jumps to ErrHandler.
        On Error GoTo ErrHandler

        If Not (IsDate(txtCreateDate.Text)) Then
            MsgBox("Incorrect date.", vbInformation, sCaption)
            txtCreateDate.Focus()
            txtCreateDate.SelectionStart = 0
            txtCreateDate.SelectionLength = Len(txtCreateDate.Text)
            Exit Sub
        End If

        If Len(txtIdealPop.Text) = 0 Then
            MsgBox("Invalid optimal value.", vbInformation, sCaption)
            SSTab1.SelectedIndex = 1
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If

        ' Zero is rejected here. Negative values cannot be typed, because the KeyPress filter
        ' drops the minus sign.
        If CDbl(txtIdealPop.Text) = 0 Then
            MsgBox("Invalid optimal value (Optimal value must be a positive non-zero value).", vbInformation, sCaption)
            SSTab1.SelectedIndex = 1
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If

        ' The estimate is the total target value split evenly across the districts. For example, a
        ' total of 700000 over 7 districts gives 100000, so any value above 200000 is refused.
        Dim dvalue As Double = m_pPlanProps.TotalTargetValue / m_pPlanProps.NumDistricts
        If CDbl(txtIdealPop.Text) > dvalue * 2 Then
            MsgBox("Optimal value is too large. It more than doubles the estimated value.", vbInformation, sCaption)
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If



        ' Turn off the visibility of the form
        Me.Visible = False

        ' update statistics form and definitions
        UpdateXML()

        ' Nothing is written to the plan unless some edit or check change set the flag.
        If m_bPropModified = True Then
            ' Update the Plan with any changes that have been made or there are errors
            ' in the XML that need to be corrected based on a new summary variable schema
            UpdatePlanProps()

            If m_bXMLModified = True Then
                If m_pPlanWS Is Nothing Then
                    MsgBox("plan workspace is nothing", vbInformation, sCaption)
                Else
                    'Add or Update the dx_stats view
                    m_pPlanWS.UpdateDxStatsView(m_pPlanProps)

                    'Reopen the DX allocation stats window
                    If Not (m_pDxExtension.PlanStatistics.PopulateAllStatsForm) Then
                        Me.Visible = True
                    End If
                End If
            End If

            DisplayCaption()
        End If

        Exit Sub

ErrHandler:
        ' Error 6 is the VB overflow error, so it is reported as an optimal value out of range.
        ' Any other error is shown with its number and description.
        If Err.Number = 6 Then
            MsgBox("Invalid optimal value (Optimal value must be a number less than or equal to 2147483647 (Long integer)).", vbInformation, sCaption)
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
        Else
            MsgBox("Unspecified error. Error number; " & CStr(Err.Number) & ". Error Description: " & Err.Description, vbExclamation, sCaption)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the districting extension by its display name and returns its plan as
    ''' IPlanProperties. If the extension is not found, the result is Nothing, and Load then shows
    ''' an error instead of filling the form.
    ''' </summary>
    Private Function ReturnPlanObject() As IPlanProperties

        Dim extension As IExtension
        extension = m_pApp.FindExtensionByName("Generic Districting Extension")
        Dim dx As IDxExtension

        dx = CType(extension, IDxExtension)

        Dim planProps As IPlanProperties

        If Not dx Is Nothing Then
            planProps = CType(dx.Plan, IPlanProperties)
        End If

        Return planProps

    End Function

    ''' <summary>
    ''' Runs the same checks and saves as OK, but keeps the form open and ignores the result of the
    ''' statistics refresh. The sCaption variable is not used here; the title is written out each
    ''' time.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click

        ' Validate that there is a create date, geography,
        ' number of districts, district captions and user name

        If Not (IsDate(txtCreateDate.Text)) Then
            MsgBox("Incorrect date.", vbInformation, "Plan Properties")
            txtCreateDate.Focus()
            txtCreateDate.SelectionStart = 0
            txtCreateDate.SelectionLength = Len(txtCreateDate.Text)
            Exit Sub
        End If

        If Len(txtIdealPop.Text) = 0 Then
            MsgBox("Invalid optimal value.", vbInformation, "Plan Properties")
            SSTab1.SelectedIndex = 1
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If

        If CDbl(txtIdealPop.Text) = 0 Then
            MsgBox("Invalid optimal value (Optimal value must be a positive non-zero value).", vbInformation, "Plan Properties")
            SSTab1.SelectedIndex = 1
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If

        Dim dvalue As Double = m_pPlanProps.TotalTargetValue / m_pPlanProps.NumDistricts
        If CDbl(txtIdealPop.Text) > dvalue * 2 Then
            MsgBox("Optimal value is too large. It more than doubles the estimated value.", vbInformation, "Plan Properties")
            txtIdealPop.Focus()
            txtIdealPop.SelectionStart = 0
            txtIdealPop.SelectionLength = Len(txtIdealPop.Text)
            Exit Sub
        End If

        ' update statistics form and definitions
        UpdateXML()

        If m_bPropModified = True Then

            UpdatePlanProps()

            If m_bXMLModified = True Then
                If m_pPlanWS Is Nothing Then
                    MsgBox("plan workspace is nothing", vbInformation, "Plan Properties")
                Else
                    m_pPlanWS.UpdateDxStatsView(m_pPlanProps)
                    ' Since Target field changed & Universe field may changed, the project setting might change
                    m_pDxExtension.PlanStatistics.PopulateAllStatsForm()
                End If
            End If

            DisplayCaption()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hide the form
        Me.Visible = False

        ' No changes were made
        m_bPropModified = False
        m_bXMLModified = False

        ' Reload the form
        If Not (m_pPlanProps Is Nothing) Then
            ' The controls are refilled from the plan, so the edits just discarded do not show
            ' when the form is opened again.
            InitializePropertyForm()
        End If
    End Sub
End Class
