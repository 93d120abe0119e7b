' An ArcMap command that undoes the last edit through the districting extension's edit interface
' and then redraws the plan geography layer. OnCreate stores the application, the extension and
' the same extension cast to IDxEdit. Enabled and OnClick use those fields. The command is enabled
' only when the extension is valid, editing is active, undo/redo is turned on and an undo is
' available. Reg and Unreg add the class to, and remove it from, ArcMap's command category during
' COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports esriDistGenPlan
Imports pelvaVan
Imports esriDistGenPF
Imports ESRI.ArcGIS.SystemUI
''' <summary>
''' A fixed Guid keeps the COM class id the same across builds, so existing registrations and
''' toolbar placements still find the command.
''' </summary>
<ProgId("zallaRa.Undo"), Guid("0DEE01F3-CE91-4307-882F-2F373C15A20F")>
Public Class Undo
    Implements ICommand
    '
    '  Class:      Undo
    '
    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension
    Private m_pDxEdit As IDxEdit
    Private m_pBitmap As Bitmap
    Private m_hBitmap As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Called during COM registration with the class's registry key. It lists the class under
    ''' ArcMap's commands category so it appears in the Customize dialog.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)

    End Sub

    ''' <summary>
    ''' Reverses Reg when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)

    End Sub

    Private Sub Class_Initialize()
        m_pBitmap = My.Resources.bmp120
        ' The colour of the top-left pixel becomes transparent, so the icon's background colour
        ' does not show.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        m_pBitmap = Nothing
        m_pDxEdit = Nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
            ' GetHbitmap creates a new GDI handle on each call, so the handle is made once and
            ' reused.
            If m_hBitmap = IntPtr.Zero Then
                m_hBitmap = m_pBitmap.GetHbitmap
            End If
            ICommand_Bitmap = m_hBitmap.ToInt32
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "Undo Assignment"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            ICommand_Enabled = False

            ' AndAlso short-circuits, so IsValid is never read on a missing extension.
            If m_pDxExtension IsNot Nothing AndAlso m_pDxExtension.IsValid Then
                ' m_pDxEdit is the same object as m_pDxExtension. Both conditions are evaluated
                ' here, and both must be True before HasUndo is checked.
                If m_pDxEdit.EditState = esriDxEditState.esriDxStateEditing And m_pDxEdit.EnableUndoRedo Then
                    If m_pDxEdit.HasUndo Then
                        ICommand_Enabled = True
                    End If
                End If
            End If

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1034
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "Undo Assignment"
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        '
        '  Will undo the last edit operation
        '
        Dim pMxDoc As IMxDocument
        Dim pPlan As IPlan
        Dim pLayer As IFeatureLayer
        Dim pPlanProperties As IPlanProperties

        ' The undo runs before the redraw, so the layer is drawn from the restored data.
        m_pDxEdit.Undo()

        pMxDoc = m_pApp.Document
        pPlan = m_pDxExtension.Plan
        pPlanProperties = pPlan
        ' The redraw is limited to the plan geography layer found for the current plan.
        pLayer = GetPlanGeographyLayer(m_pApp, pPlanProperties)
        pPlan = pPlanProperties
        pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, pLayer, Nothing)

        pMxDoc = Nothing
        pLayer = Nothing

    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        m_pDxExtension = GetPlanProperties(m_pApp)
        ' The extension is kept a second time as IDxEdit for the edit-state, undo and redo calls.
        m_pDxEdit = m_pDxExtension
    End Sub
End Class
