' Adds a toolbar command that replays the most recently undone plan-assignment edit. The
' constructor prepares the icon. OnCreate resolves the districting extension and keeps it under
' both IDxExtension and IDxEdit. Enabled turns the button on only while an edit session with
' undo/redo is active and a redo is available. OnClick redoes the edit and then redraws only the
' plan geography layer. The shared Reg and Unreg hooks add the class to ArcMap's command category
' during COM registration.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports ESRI.ArcGIS.ADF.CATIDs
Imports pelvaVan
Imports esriDistGenPlan

<ProgId("zallaRa.Redo"), Guid("AA0BCEC9-8741-4e68-89BC-5CF453BB13AD")> _
Public Class Redo
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension
    Private m_pDxEdit As IDxEdit
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As IntPtr

    ''' <summary>
    ''' Runs during COM registration and adds the class under the MxCommands component category, so
    ''' ArcMap lists it among its commands. Unreg reverses this.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Initialize_Renamed()

        m_pBitmap = My.Resources.bmp119

        ' Treats the colour of the top-left pixel as background and makes every pixel of that
        ' colour transparent.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pDxEdit = Nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' The GDI handle is created on the first request and reused afterwards, so repeated
            ' toolbar queries don't create new handles. ToInt32 gives the integer form that
            ' ICommand.Bitmap expects.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            Return m_hBitmap.ToInt32

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' Caption, Message and Name return Nothing; the command is presented through its
            ' bitmap and tooltip.
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim bState As Boolean = False

            ' AndAlso skips IsValid when the extension is missing. The next line uses And, so
            ' EditState and EnableUndoRedo are both read before HasRedo is checked.
            If m_pDxExtension IsNot Nothing AndAlso m_pDxExtension.IsValid Then
                If m_pDxEdit.EditState = esriDxEditState.esriDxStateEditing And m_pDxEdit.EnableUndoRedo Then
                    If m_pDxEdit.HasRedo Then
                        bState = True
                    End If
                End If
            End If

            Return bState
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 1034
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return Nothing
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Redo runs first, so the refresh below draws the restored assignment.
        m_pDxEdit.Redo()

        Dim pMxDoc As IMxDocument
        Dim pPlan As IPlan
        Dim pPlanGeo As IFeatureLayer

        pMxDoc = m_pApp.Document
        pPlan = m_pDxExtension.Plan
        pPlanGeo = GetPlanGeographyLayer(m_pApp, pPlan)

        ' Refreshing only the geography phase of the plan geography layer redraws that layer
        ' instead of the whole view.
        pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, pPlanGeo, Nothing)

        pMxDoc = Nothing
        pPlanGeo = Nothing
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook

        m_pDxExtension = GetPlanProperties(m_pApp)
        ' The same extension object is read as IDxEdit, so both fields point to one object that
        ' must implement both interfaces.
        m_pDxEdit = m_pDxExtension
    End Sub

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Redo Assignment"
        End Get
    End Property


End Class
