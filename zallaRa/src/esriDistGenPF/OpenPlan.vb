Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Districting Admin menu command. Opens an existing plan.
    ''' </summary>
    <ProgId("esriDistGenPF.OpenPlan"), Guid("DEB7979F-919F-46CC-9E26-A35D30539A65")> _
    Public Class OpenPlan
        Implements ESRI.ArcGIS.SystemUI.ICommand

        ''' <summary>
        ''' Lets the user pick a plan document and opens it in the host. OnCreate stores the host
        ''' application, and OnClick uses it to open the chosen file. Nothing about the plan itself
        ''' is read here.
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
                ICommand_Caption = "Open Plan..."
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
                ICommand_Message = "Open an existing plan."
            End Get
        End Property

        ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
            Get
                ICommand_Name = "OpenPlan"
            End Get
        End Property

        ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get
                ICommand_Tooltip = "Open Plan"
            End Get
        End Property

        ' The user picks a plan's document under the plan home; the host opens it and the extension loads the plan.
        Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
            Dim pDialog As New OpenFileDialog
            pDialog.Title = "Open Plan"
            ' Only .mxd files are offered, the kind of document CreatePlan writes beside the plan
            ' XML.
            pDialog.Filter = "Plan documents (*.mxd)|*.mxd"
            ' The dialog starts in g_PlanHome, but the user can still browse elsewhere.
            pDialog.InitialDirectory = elneVo.InitMain.g_PlanHome
            ' Cancelling leaves the host's current document unchanged.
            If pDialog.ShowDialog() = DialogResult.OK Then m_pApp.OpenDocument(pDialog.FileName)
        End Sub

        ''' <summary>
        ''' The hook must be the host application, because OnClick calls OpenDocument on it.
        ''' </summary>
        Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            m_pApp = hook
        End Sub

    End Class

End Namespace
