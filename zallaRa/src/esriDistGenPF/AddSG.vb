Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Adds source geography to a plan workspace.
    ''' </summary>
    <ProgId("esriDistGenPF.AddSG"), Guid("E07222F7-FCF8-4060-A1B3-9315A1B838D3")> _
    Public Class AddSG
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
                ICommand_Caption = "Add Source Geography..."
            End Get
        End Property

        ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                ICommand_Category = "Districting Tools"
            End Get
        End Property

        ''' <summary>
        ''' The getter assigns nothing, so it returns False and the command never shows as checked.
        ''' </summary>
        ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
            Get
            End Get
        End Property

        ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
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
                ICommand_Message = "Add source geography to a plan workspace."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "AddSG"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Add Source Geography"
            End Get
        End Property

        ''' <summary>
        ''' After OK, the dialog's controls supply the values: Combo2 gives the plan workspace path,
        ''' Text1 the source path, Combo3 the source type and Combo1 the key field.
        ''' </summary>
        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmSourceGeography
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim pSG As esriDistGenPlan._ISGFormProperties = New esriDistGenPlan.SGFormProperties
                pSG.PlanWSPath = frm.Combo2.Text
                pSG.SourceDataSetPath = frm.Text1.Text
                pSG.SGSourceType = frm.Combo3.Text
                pSG.SGKeyFld = frm.Combo1.Text
                ' The success message uses SGName, which is set inside AddSourceGeography from the
                ' source dataset's name.
                If AddSourceGeography(pSG) Then MsgBox("Source geography " & pSG.SGName & " added.", MsgBoxStyle.Information, "Add Source Geography")
            End If
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the source feature class into the plan workspace and records it with its key field in DX_SG.
        ''' </summary>
        Public Function AddSourceGeography(ByVal pSG As esriDistGenPlan._ISGFormProperties) As Boolean
            ' The source path is resolved by OpenSource, either as a shapefile or as a feature
            ' class inside a .mdb file.
            Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(pSG.PlanWSPath)
            Dim pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = OpenSource(pSG.SourceDataSetPath)
            ' The copy keeps the source dataset's name. A source "C:\data\tracts.shp" becomes the
            ' feature class "tracts" in the plan workspace.
            pSG.SourceDataSetName = CType(pInFC, ESRI.ArcGIS.Geodatabase.IDataset).Name
            pSG.SGName = pSG.SourceDataSetName
            ' A same-named feature class already in the workspace, or a missing key field, stops
            ' the method before anything is copied or recorded. So each SG_NAME can be added only
            ' once.
            If CType(pWS, ESRI.ArcGIS.Geodatabase.IWorkspace2).NameExists(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass, pSG.SGName) Or pInFC.FindField(pSG.SGKeyFld) < 0 Then
                MsgBox("The workspace already holds " & pSG.SGName & ", or the source has no field " & pSG.SGKeyFld & ".", MsgBoxStyle.Exclamation, "Add Source Geography")
                Return False
            End If
            Dim pOutName As ESRI.ArcGIS.Geodatabase.IDatasetName = New ESRI.ArcGIS.Geodatabase.FeatureClassName
            pOutName.Name = pSG.SGName
            pOutName.WorkspaceName = CType(pWS, ESRI.ArcGIS.Geodatabase.IDataset).FullName
            Dim pConverter As ESRI.ArcGIS.Geodatabase.IFeatureDataConverter = New ESRI.ArcGIS.Geodatabase.FeatureDataConverter
            ' The arguments are: no query filter (all features), no target feature dataset (a
            ' standalone class), the input's geometry definition, all input fields, the default
            ' configuration keyword, a flush every 1000 features and no parent window.
            pConverter.ConvertFeatureClass(CType(pInFC, ESRI.ArcGIS.Geodatabase.IDataset).FullName, Nothing, Nothing, pOutName, Nothing, pInFC.Fields, "", 1000, 0)
            ' Reopened from the plan workspace, so DX_SG and the cross-reference are built from
            ' the copy rather than the source.
            pSG.SGFeatureClass = pWS.OpenFeatureClass(pSG.SGName)
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_SG")
            pSG.SGNameID = NextID(pTable, "SG_NAME_ID")
            InsertRow(pTable, New String() {"SG_NAME_ID", "SG_NAME", "SG_TABLE_NAME", "SG_COLNAME"}, New Object() {pSG.SGNameID, pSG.SGName, pSG.SGName, pSG.SGKeyFld})
            ' The cross-reference is built only when the source carries both SUM_LEVEL and
            ' SG_P_ID.
            If pInFC.FindField("SUM_LEVEL") >= 0 And pInFC.FindField("SG_P_ID") >= 0 Then AddParentChildXref(pWS, pSG.SGFeatureClass)
            Return True
        End Function

        ''' <summary>
        ''' A census of nested levels (SG_ID, its parent SG_P_ID, SUM_LEVEL 1 county to 4 block) gives DX_SGPC_XREF, the parent/child cross-reference the plan geography reads.
        ''' </summary>
        Private Sub AddParentChildXref(ByVal pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass)
            ' The table is created only the first time. Later source geographies append their rows
            ' to the same table, and those rows carry no DX_SG id. Each triple is a name, type 1
            ' (esriFieldTypeInteger) and length 4.
            If Not CType(pWS, ESRI.ArcGIS.Geodatabase.IWorkspace2).NameExists(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable, "DX_SGPC_XREF") Then pWS.CreateTable("DX_SGPC_XREF", NewFields(New Object() {"SG_ID", 1, 4, "SG_P_ID", 1, 4, "SUM_LEVEL", 1, 4}), Nothing, Nothing, "")
            Dim pXref As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_SGPC_XREF")
            ' One cross-reference row is written per feature of the copied class. The field
            ' indexes are looked up again for every row.
            For Each pRow As ESRI.ArcGIS.Geodatabase.IRow In ReadRows(pFC)
                InsertRow(pXref, New String() {"SG_ID", "SG_P_ID", "SUM_LEVEL"}, New Object() {pRow.Value(pFC.FindField("SG_ID")), pRow.Value(pFC.FindField("SG_P_ID")), pRow.Value(pFC.FindField("SUM_LEVEL"))})
            Next
        End Sub

        ''' <summary>
        ''' The hook is stored in an IApplication field through VB's implicit conversion from
        ''' Object.
        ''' </summary>
        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
