' An ArcMap command that asks the user to confirm and then resets the plan geography by calling
' InsertMaxPlanLevel on a new PlanGeography. After that it commits and clears the plan statistics
' selection and redraws the geography phase of the active view. OnCreate stores the application,
' its document and the districting extension. Enabled and OnClick both read those fields, so
' OnCreate must run first. The command is enabled only while the extension exists, reports itself
' valid and is in the editing state.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports pelvaVan
Imports esriDistGenUm
Imports esriDistGenPF
Imports esriDistGenPlan
Imports elneVo
Imports esriDistGenDW
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports evraRen
Imports stdole
''' <summary>
''' The ProgId is the COM name under which ArcMap creates this command.
''' </summary>
<System.Runtime.InteropServices.ProgId("UnExplode_NET.UnExplode")>
Public Class UnExplode
    Implements ICommand
    '
    '  Class:      UnExplode
    '  Function:   Deals with erasing Planning Areas.
    '
    Private m_pApp As IApplication
    ''' <summary>
    ''' Set in OnCreate and used in OnClick to redraw the active view.
    ''' </summary>
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Set in OnCreate from GetPlanProperties. It can be Nothing, which Enabled guards against.
    ''' </summary>
    Private m_pDxExtension As IDxExtension

    Private Sub Class_Terminate()
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "UnExplode"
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
            Dim pDxEdit As IDxEdit

            ICommand_Enabled = False
            ' The extension object is also cast to IDxEdit to read its edit state. Assigning
            ' Nothing here is harmless because the null check follows before any use.
            pDxEdit = m_pDxExtension

            ' Each condition must hold in turn: a non-null extension, IsValid, then the editing
            ' state. If any fails, the result stays False.
            If Not m_pDxExtension Is Nothing Then
                If m_pDxExtension.IsValid Then
                    If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                        ICommand_Enabled = True
                    Else
                        ICommand_Enabled = False
                    End If
                End If
            End If
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1033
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
            ICommand_Name = "UnExplode Districts"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        '
        '  Unexplode will erase any planning areas from the
        '  selected spatial units.  Any features within the active
        '  view which are planning areas will not be affected.
        '
        Dim lTest As Integer

        ' MsgBox returns a MsgBoxResult, held here as an Integer. Any answer other than Yes leaves
        ' the plan untouched.
        lTest = MsgBox("This will reset the source geography" & vbCrLf & "to the maximum level.  Are you sure?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Unexplode")

        If lTest = MsgBoxResult.Yes Then
            ' The order matters: the plan table is reset first, then the statistics selection is
            ' committed and cleared, and the view is redrawn last so the drawing shows the reset
            ' data.
            ClearPlanTable()

            With m_pDxExtension.PlanStatistics
                .CommitSelection()
                .ClearSelection()
            End With

            ' Passing Nothing for both the data and the envelope redraws the geography phase of
            ' the whole view rather than a single layer.
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
        End If
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        ' GetPlanProperties looks up the districting extension from the application hook.
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

    Private Sub ClearPlanTable()
        ' A throwaway PlanGeography is created for each call. No instance is kept between clicks.
        With New PlanGeography
            .InsertMaxPlanLevel()
        End With
    End Sub
End Class
