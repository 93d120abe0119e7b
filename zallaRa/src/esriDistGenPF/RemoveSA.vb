Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Removes source attributes from a plan workspace.
    ''' </summary>
    <ProgId("esriDistGenPF.RemoveSA"), Guid("FDDE9E81-052F-4493-BC69-14C8264E5008")> _
    Public Class RemoveSA
        Implements ESRI.ArcGIS.SystemUI.ICommand

        ''' <summary>
        ''' Removes a source-attributes entry from a plan workspace. OnClick lists the workspaces,
        ''' refills the source list from DX_SA whenever the workspace changes, and passes the chosen
        ''' entry's ID to RemoveSA. RemoveSA refuses when any DX_PLAN_DATA row refers to that ID.
        ''' Otherwise it deletes the entry's DX_SA and DX_VARS rows. m_pApp holds the host passed to
        ''' OnCreate.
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
                ICommand_Caption = "Remove Source Attributes..."
            End Get
        End Property

        ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
            Get
                ICommand_Category = "Districting Tools"
            End Get
        End Property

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
                ICommand_Message = "Remove source attributes from a plan workspace."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "RemoveSA"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Remove Source Attributes"
            End Get
        End Property

        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmAdmin("Remove Source Attributes")
            Dim cboWS As ComboBox = frm.AddRow("Plan workspace:", New ComboBox)
            Dim lstSources As ListBox = frm.AddRow("Source Attributes:", New ListBox)
            ' This handler is wired before the workspace list is filled, so selecting the first
            ' workspace below loads that workspace's entries at once.
            AddHandler cboWS.SelectedIndexChanged, Sub()
                                                       lstSources.Items.Clear()
                                                       lstSources.Items.AddRange(SourceItems(OpenWorkspace(cboWS.Text), "DX_SA", "SA").ToArray())
                                                   End Sub
            cboWS.Items.AddRange(PlanWorkspaces())
            If cboWS.Items.Count > 0 Then cboWS.SelectedIndex = 0
            ' The list gets no preset selection, so nothing is removed unless the user picks an
            ' entry; a cancelled dialog also removes nothing.
            If frm.ShowAdmin() And lstSources.SelectedIndex >= 0 Then
                ' ItemID turns the listed entry back into the SA_NAME_ID that RemoveSA checks and
                ' deletes by.
                If RemoveSA(cboWS.Text, ItemID(lstSources.Text)) Then MsgBox("Source Attributes removed.", MsgBoxStyle.Information, "Remove Source Attributes")
            End If
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Deletes the source attributes' DX_SA row and DX_VARS rows, unless a plan uses them; the table stays.
        ''' </summary>
        Public Function RemoveSA(ByVal sWSPath As String, ByVal nID As Integer) As Boolean
            Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = OpenWorkspace(sWSPath)
            ' Any DX_PLAN_DATA row with this SA_NAME_ID blocks removal, because CreatePlan records
            ' each plan's source attributes there.
            If Not FindRow(pWS.OpenTable("DX_PLAN_DATA"), "SA_NAME_ID", nID) Is Nothing Then
                MsgBox("A plan uses these source attributes; they stay.", MsgBoxStyle.Exclamation, "Remove Source Attributes")
                Return False
            End If
            ' The DX_SA entry is deleted first, then the DX_VARS rows that VarSetsXml would read
            ' for plans on these attributes; both deletions match on SA_NAME_ID.
            DeleteRows(pWS.OpenTable("DX_SA"), "SA_NAME_ID", nID)
            DeleteRows(pWS.OpenTable("DX_VARS"), "SA_NAME_ID", nID)
            ' True only tells the caller that both deletions ran, which triggers its confirmation
            ' message.
            Return True
        End Function

        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
