Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Adds source attributes to a plan workspace.
    ''' </summary>
    <ProgId("esriDistGenPF.AddSA"), Guid("9137B452-D8E7-4795-88A9-D517EC5998D1")> _
    Public Class AddSA
        Implements ESRI.ArcGIS.SystemUI.ICommand

        ''' <summary>
        ''' Holds the hook that OnCreate receives; no other line in this class reads it.
        ''' </summary>
        Private m_pApp As IApplication

        Public Sub New()
            MyBase.New()
        End Sub

        ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
            Get

            End Get
        End Property

        ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
            Get
                ICommand_Caption = "Add Source Attributes..."
            End Get
        End Property

        ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                ICommand_Category = "Districting Tools"
            End Get
        End Property

        ''' <summary>
        ''' The getter assigns nothing, so it returns False, the Boolean default, and the command
        ''' never shows as checked.
        ''' </summary>
        ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
            Get
            End Get
        End Property

        ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
                ' Always True, with no check on the application or the workspace, so the command
                ' is available at any time.
                ICommand_Enabled = True
            End Get
        End Property

        ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
            Get

            End Get
        End Property

        ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
            Get
                ICommand_HelpFile = zallaRa.InitMain.g_sHelpFile
            End Get
        End Property

        ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
            Get
                ICommand_Message = "Add source attributes to a plan workspace."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "AddSA"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Add Source Attributes"
            End Get
        End Property

        ''' <summary>
        ''' The two handlers are attached before cboWS is filled. Setting SelectedIndex to 0 then
        ''' fires the workspace handler, which fills the table list. If the items were filled first,
        ''' the first workspace would show with an empty table list.
        ''' </summary>
        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmAdmin("Add Source Attributes")
            Dim cboWS As ComboBox = frm.AddRow("Plan workspace:", New ComboBox)
            Dim cboTable As ComboBox = frm.AddRow("Attribute table:", New ComboBox)
            Dim cboKey As ComboBox = frm.AddRow("Key field:", New ComboBox)
            Dim cboUniv As ComboBox = frm.AddRow("Universe field:", New ComboBox)
            Dim cboOpt As ComboBox = frm.AddRow("Target field:", New ComboBox)
            Dim lstStats As CheckedListBox = frm.AddRow("Statistics fields:", New CheckedListBox)
            ' Changing the workspace reopens it from its path and replaces the table list. The
            ' field lists are refilled only when a table is then picked.
            AddHandler cboWS.SelectedIndexChanged, Sub()
                                                       cboTable.Items.Clear()
                                                       cboTable.Items.AddRange(TableNames(OpenWorkspace(cboWS.Text)))
                                                   End Sub
            AddHandler cboTable.SelectedIndexChanged, Sub()
                                                          ' Each table pick opens the workspace again by path
                                                          ' and reads the chosen table's fields afresh.
                                                          Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = OpenWorkspace(cboWS.Text).OpenTable(cboTable.Text)
                                                          For Each cbo As ComboBox In New ComboBox() {cboKey, cboUniv, cboOpt}
                                                              cbo.Items.Clear()
                                                          Next
                                                          lstStats.Items.Clear()
                                                          ' Every field goes to the key list, but only fields
                                                          ' that IsNumber accepts go to the universe, target
                                                          ' and statistics lists. For fields OBJECTID (OID),
                                                          ' GEOID (text) and POP (integer), the key list gets
                                                          ' all three and the other three lists get only POP.
                                                          For i As Integer = 0 To pTable.Fields.FieldCount - 1
                                                              cboKey.Items.Add(pTable.Fields.Field(i).Name)
                                                              If IsNumber(pTable.Fields.Field(i)) Then
                                                                  cboUniv.Items.Add(pTable.Fields.Field(i).Name)
                                                                  cboOpt.Items.Add(pTable.Fields.Field(i).Name)
                                                                  lstStats.Items.Add(pTable.Fields.Field(i).Name)
                                                              End If
                                                          Next
                                                      End Sub
            ' With no plan workspaces found, every list stays empty and no handler fires.
            cboWS.Items.AddRange(PlanWorkspaces())
            If cboWS.Items.Count > 0 Then cboWS.SelectedIndex = 0
            ' Control values are read only when ShowAdmin returns True. A cancelled dialog writes
            ' nothing.
            If frm.ShowAdmin() Then
                Dim pSA As esriDistGenPlan._ISAFormProperties = New esriDistGenPlan.SAFormProperties
                pSA.PlanWSPath = cboWS.Text
                pSA.SourceDataSetName = cboTable.Text
                pSA.SAKeyFld = cboKey.Text
                pSA.UnivFld = cboUniv.Text
                ' An empty target falls back to the universe field. AddSourceAttributes then
                ' writes no separate TARGET variable, and the _DEV variable is built on the
                ' universe field.
                pSA.OptFld = If(cboOpt.Text = "", cboUniv.Text, cboOpt.Text)
                Dim sStats As New List(Of String)
                ' Only the ticked statistics fields are passed on. The unticked numeric fields are
                ' still recorded, but with status OFF.
                For Each sFld As String In lstStats.CheckedItems
                    sStats.Add(sFld)
                Next
                ' The success message needs SAName, which AddSourceAttributes sets. On failure the
                ' function has already shown its own message.
                If AddSourceAttributes(pSA, sStats.ToArray()) Then MsgBox("Source attributes " & pSA.SAName & " added.", MsgBoxStyle.Information, "Add Source Attributes")
            End If
            ' Disposed only after every control value has been copied into pSA.
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Records a table of the plan workspace as source attributes in DX_SA, with its universe and target totals,
        ''' and its statistics variables in DX_VARS: universe, target (when another field), target_DEV, then each other
        ''' numeric field, ON when listed in sStatFlds.
        ''' </summary>
        Public Function AddSourceAttributes(ByVal pSA As esriDistGenPlan._ISAFormProperties, ByVal sStatFlds() As String) As Boolean
            ' Both the workspace and the table are reopened from the saved path and name. SAName
            ' is simply the table's name.
            Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(pSA.PlanWSPath)
            pSA.SATable = pWS.OpenTable(pSA.SourceDataSetName)
            pSA.SAName = pSA.SourceDataSetName
            Dim nUniv As Integer = pSA.SATable.FindField(pSA.UnivFld)
            Dim nOpt As Integer = pSA.SATable.FindField(pSA.OptFld)
            ' A missing key, universe or target field (FindField returns -1) returns False before
            ' anything is written, so DX_SA and DX_VARS stay unchanged.
            If nUniv < 0 Or nOpt < 0 Or pSA.SATable.FindField(pSA.SAKeyFld) < 0 Then
                MsgBox("The table " & pSA.SAName & " lacks the key, universe or target field.", MsgBoxStyle.Exclamation, "Add Source Attributes")
                Return False
            End If
            ' A census of nested levels is totalled at its top level, where a new plan starts.
            Dim pRows As List(Of ESRI.ArcGIS.Geodatabase.IRow) = ReadRows(pSA.SATable)
            ' Without a SUM_LEVEL field, nTop is 0 and the test below never skips a row. With
            ' levels 1, 1, 2 and 4, nTop is 1 and only the two level-1 rows are summed.
            Dim nLevel As Integer = pSA.SATable.FindField("SUM_LEVEL")
            Dim nTop As Integer = If(nLevel < 0, 0, pRows.Min(Function(r) CInt(r.Value(nLevel))))
            For Each pRow As ESRI.ArcGIS.Geodatabase.IRow In pRows
                If nLevel >= 0 AndAlso CInt(pRow.Value(nLevel)) <> nTop Then Continue For
                ' Val reads the leading number of the text, so "1200" adds 1200 and non-numeric
                ' text adds 0. Both totals are added onto whatever pSA already holds.
                pSA.nSumUnivFldVal = pSA.nSumUnivFldVal + Val(CStr(pRow.Value(nUniv)))
                pSA.nSumOptFldVal = pSA.nSumOptFldVal + Val(CStr(pRow.Value(nOpt)))
            Next
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_SA")
            ' NextID returns the highest existing SA_NAME_ID plus one. Existing IDs 1 and 3 give
            ' 4; an empty table gives 1.
            pSA.SANameID = NextID(pTable, "SA_NAME_ID")
            ' InsertRow pairs names with values by position, so the two arrays must keep the same
            ' order. SA_NAME and SA_TABLE_NAME both get the table name.
            InsertRow(pTable, New String() {"SA_NAME_ID", "SA_NAME", "SA_TABLE_NAME", "SA_COLUMN_NAME", "SA_UNIV_COLUMN", "SA_OPT_COLUMN", "SA_UNIV_TOTAL", "SA_OPT_TOTAL"},
                      New Object() {pSA.SANameID, pSA.SAName, pSA.SAName, pSA.SAKeyFld, pSA.UnivFld, pSA.OptFld, pSA.nSumUnivFldVal, pSA.nSumOptFldVal})
            Dim pVars As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_VARS")
            Dim sVarNames() As String = New String() {"SA_NAME_ID", "DXVAR", "TYPE", "STATUS", "DESCRIPTION", "SQLPART"}
            ' For a table "blocks" and the field POP, this template gives "SUM([blocks].[POP])".
            Dim sSum As String = "SUM([" & pSA.SAName & "].[{0}])"
            InsertRow(pVars, sVarNames, New Object() {pSA.SANameID, pSA.UnivFld, "UNIVERSE", "ON", pSA.UnivFld, String.Format(sSum, pSA.UnivFld)})
            ' A TARGET row is written only when the target differs from the universe, which avoids
            ' two rows for one field.
            If pSA.OptFld <> pSA.UnivFld Then InsertRow(pVars, sVarNames, New Object() {pSA.SANameID, pSA.OptFld, "TARGET", "ON", pSA.OptFld, String.Format(sSum, pSA.OptFld)})
            ' The deviation expression keeps the %IDEAL_POPULATION% token in its text as it is.
            ' For POP it reads "(SUM([blocks].[POP])) - %IDEAL_POPULATION%".
            InsertRow(pVars, sVarNames, New Object() {pSA.SANameID, pSA.OptFld & "_DEV", "DEV", "ON", pSA.OptFld & " deviation", "(" & String.Format(sSum, pSA.OptFld) & ") - %IDEAL_POPULATION%"})
            For i As Integer = 0 To pSA.SATable.Fields.FieldCount - 1
                Dim sFld As String = pSA.SATable.Fields.Field(i).Name
                ' The universe and target fields are excluded by index and the key by name, since
                ' they already have rows or are not statistics. Array.IndexOf needs an exact,
                ' case-sensitive name match to set a field ON.
                If IsNumber(pSA.SATable.Fields.Field(i)) And i <> nUniv And i <> nOpt And sFld <> pSA.SAKeyFld Then
                    InsertRow(pVars, sVarNames, New Object() {pSA.SANameID, sFld, "STAT", If(Array.IndexOf(sStatFlds, sFld) >= 0, "ON", "OFF"), sFld, String.Format(sSum, sFld)})
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' The hook is stored in an IApplication field through VB's implicit conversion from
        ''' Object.
        ''' </summary>
        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
