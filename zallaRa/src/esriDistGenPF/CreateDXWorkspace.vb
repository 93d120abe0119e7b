Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Creates a plan workspace.
    ''' </summary>
    <ProgId("esriDistGenPF.CreateDXWorkspace"), Guid("13739F81-2206-4262-83AF-355B016566E4")> _
    Public Class CreateDXWorkspace
        Implements ESRI.ArcGIS.SystemUI.ICommand

        ''' <summary>
        ''' Makes a new plan workspace by copying the template database PlanWorkspace.mdb. OnClick
        ''' reads the trimmed name from the dialog and passes it to CreateWorkspace. CreateWorkspace
        ''' builds the target path under the plan home, refuses an empty or existing name, copies
        ''' the template and returns the new path. A success message follows only when a path comes
        ''' back.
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
                ICommand_Caption = "Create Plan Workspace..."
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
                ICommand_Message = "Create a plan workspace."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "CreateDXWorkspace"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Create Plan Workspace"
            End Get
        End Property

        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim frm As New zallaRa.frmDXWorkspace
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' CreateWorkspace returns "" after its own warning, so this message only follows a
                ' real copy.
                If CreateWorkspace(Trim(frm.Text1.Text)) <> "" Then MsgBox("Plan workspace " & Trim(frm.Text1.Text) & " created.", MsgBoxStyle.Information, "Create Plan Workspace")
            End If
            frm.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the template workspace to &lt;PLAN_HOME&gt;\&lt;name&gt;.mdb; returns its path, or "" when the name is taken.
        ''' </summary>
        Public Function CreateWorkspace(ByVal sName As String) As String
            ' InstallPath resolves the plan home setting; a name of County gives <plan
            ' home>\County.mdb.
            Dim sHome As String = InstallPath(elneVo.InitMain.g_PlanHome)
            Dim sPath As String = sHome & "\" & sName & ".mdb"
            ' The existence check comes first because File.Copy without overwrite throws when the
            ' target already exists.
            If sName = "" Or System.IO.File.Exists(sPath) Then
                MsgBox("Plan workspace " & sPath & " already exists or has no name.", MsgBoxStyle.Exclamation, "Create Plan Workspace")
                Return ""
            End If
            ' CreateDirectory does nothing when the folder exists, so the first workspace made
            ' also creates the plan home.
            System.IO.Directory.CreateDirectory(sHome)
            ' The new workspace is a file copy of the template in the templates folder.
            System.IO.File.Copy(System.IO.Path.Combine(InstallPath(elneVo.InitMain.g_Templates), "PlanWorkspace.mdb"), sPath)
            Return sPath
        End Function

        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
