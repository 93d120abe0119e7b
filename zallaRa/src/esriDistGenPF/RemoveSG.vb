Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Removes source geography from a plan workspace.
    ''' </summary>
    <ProgId("esriDistGenPF.RemoveSG"), Guid("B276E7B9-0B2D-4EA7-BCE7-A7119029F93C")> _
    Public Class RemoveSG
        Implements ESRI.ArcGIS.SystemUI.ICommand

        Private m_pApp As IApplication

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The getter assigns nothing, so the property returns 0.
        ''' </summary>
        ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
            Get

            End Get
        End Property

        ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
            Get
                ICommand_Caption = "Remove Source Geography..."
            End Get
        End Property

        ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                ICommand_Category = "Districting Tools"
            End Get
        End Property

        ''' <summary>
        ''' The getter assigns nothing, so it returns False and the command is never shown as
        ''' checked.
        ''' </summary>
        ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
            Get
            End Get
        End Property

        ''' <summary>
        ''' The command stays enabled even when there are no plan workspaces, because OnClick copes
        ''' with an empty list.
        ''' </summary>
        ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
                ICommand_Enabled = True
            End Get
        End Property

        ''' <summary>
        ''' The getter assigns nothing, so it returns 0.
        ''' </summary>
        ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
            Get

            End Get
        End Property

        ''' <summary>
        ''' This is the help file shared through InitMain.
        ''' </summary>
        ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
            Get
                ICommand_HelpFile = zallaRa.InitMain.g_sHelpFile
            End Get
        End Property

        ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
            Get
                ICommand_Message = "Remove source geography from a plan workspace."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "RemoveSG"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Remove Source Geography"
            End Get
        End Property

        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmAdmin("Remove Source Geography")
            Dim cboWS As ComboBox = frm.AddRow("Plan workspace:", New ComboBox)
            Dim lstSources As ListBox = frm.AddRow("Source Geography:", New ListBox)
            ' Each workspace pick rebuilds the source list from that workspace's DX_SG table.
            ' Clearing first keeps the previous workspace's entries out of the list.
            AddHandler cboWS.SelectedIndexChanged, Sub()
                                                       lstSources.Items.Clear()
                                                       lstSources.Items.AddRange(SourceItems(OpenWorkspace(cboWS.Text), "DX_SG", "SG").ToArray())
                                                   End Sub
            ' The handler is attached before the workspaces are added, so selecting the first one
            ' below fires it and fills the source list. With no workspaces nothing is selected,
            ' and the list stays empty.
            cboWS.Items.AddRange(PlanWorkspaces())
            If cboWS.Items.Count > 0 Then cboWS.SelectedIndex = 0
            ' And evaluates both sides, so the selection is read even after Cancel. Nothing is
            ' removed unless OK was pressed with a source selected.
            If frm.ShowAdmin() And lstSources.SelectedIndex >= 0 Then
                ' The success message appears only when RemoveSG returns True, because a refusal
                ' has already shown its own warning.
                If RemoveSG(cboWS.Text, ItemID(lstSources.Text)) Then MsgBox("Source Geography removed.", MsgBoxStyle.Information, "Remove Source Geography")
            End If
            ' ShowDialog does not dispose the form when it closes, so it is released here.
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Drops the source geography's feature class and its DX_SG row, unless a plan or source attributes use it.
        ''' </summary>
        Public Function RemoveSG(ByVal sWSPath As String, ByVal nID As Integer) As Boolean
            ' The DX_SG row for nID gives the feature class name. The removal is refused if any
            ' DX_PLAN_DATA row has the same SG_NAME_ID, or if any DX_SA row names that table in
            ' SA_TABLE_NAME.
            Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(sWSPath)
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable("DX_SG")
            Dim sName As String = FindRow(pTable, "SG_NAME_ID", nID).Value(pTable.FindField("SG_TABLE_NAME"))
            ' Or evaluates both lookups. Both checks run before anything is deleted, so a refused
            ' removal leaves the workspace unchanged.
            If Not FindRow(pWS.OpenTable("DX_PLAN_DATA"), "SG_NAME_ID", nID) Is Nothing Or Not FindRow(pWS.OpenTable("DX_SA"), "SA_TABLE_NAME", sName) Is Nothing Then
                MsgBox("A plan or source attributes use " & sName & "; it stays.", MsgBoxStyle.Exclamation, "Remove Source Geography")
                Return False
            End If
            ' sName was read from the DX_SG row before the row is deleted here. It then names the
            ' feature class that is dropped next.
            DeleteRows(pTable, "SG_NAME_ID", nID)
            CType(pWS.OpenFeatureClass(sName), ESRI.ArcGIS.Geodatabase.IDataset).Delete()
            Return True
        End Function

        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            ' This keeps the hook that the framework passes when it creates the command.
            m_pApp = hook
        End Sub

    End Class

End Namespace
