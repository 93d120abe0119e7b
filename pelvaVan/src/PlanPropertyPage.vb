Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CartoUI 'for IRendererPropertyPage
Imports ESRI.ArcGIS.Geometry
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' This GUID must stay equal to the string returned by IRendererPropertyPage_ClassID.
''' </summary>
<System.Runtime.InteropServices.Guid("566A6BB8-0300-4d0b-BB4B-F966B6C6187B"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), _
System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.ProgId("PlanPropertyPage")> Public Class PlanPropertyPage
    Implements IComPropertyPage
    Implements IPropertyPageContext
    Implements IRendererPropertyPage

    Private m_frmPage As frmPropPage
    Private m_sTitle As String
    Private m_iWidth As Integer
    Private m_iHeight As Integer
    ''' <summary>
    ''' This is assigned only in SetObjects, and only for an IPlanRenderer.
    ''' </summary>
    Private m_pRend As IPlanRenderer

    ''' <summary>
    ''' This caches the symbology type between CreateCompatibleObject and SetObjects. It is 0 until
    ''' CreateCompatibleObject sees a plan renderer.
    ''' </summary>
    Private m_iSymbologyType As Integer

    Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DistrictingExtension\PlanPropertyPage.cls"

    ''' <summary>
    ''' This registers the class in the renderer property page category when the assembly is
    ''' registered for COM.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        CATIDs.RendererPropertyPages.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        CATIDs.RendererPropertyPages.Unregister(regKey)
    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()
        On Error GoTo ErrorHandler
        'create and initially hide the page's associated form
        m_frmPage = New frmPropPage
        ' Minimizing the form and keeping it off the taskbar keeps the Show/Hide below from
        ' appearing as a normal window.
        m_frmPage.WindowState = FormWindowState.Minimized
        m_frmPage.ShowInTaskbar = False
        m_pRend = Nothing
        'the title will be used as the Tree node name
        m_sTitle = m_frmPage.Text
        'the width and height will be used as the page dimensions
        m_iWidth = VB6.PixelsToTwipsX(m_frmPage.Width)
        m_iHeight = VB6.PixelsToTwipsY(m_frmPage.Height)
        'bug in ArcGIS interferes with backcolor; the control doesn't show
        'unless it is shown initially
        m_frmPage.Show()
        m_frmPage.Hide()
        Exit Sub
ErrorHandler:
        MsgBox("Error in Class_Initialize. Error number: " & Err.Number & _
            " Description: " & Err.Description, MsgBoxStyle.Information, "Property Page")
    End Sub
    ''' <summary>
    ''' The form is created in the constructor, so every interface member can assume m_frmPage
    ''' exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        m_pRend = Nothing
        m_frmPage = Nothing
    End Sub
    '
    'IComPropertyPage Implementation
    '
    Private Function IComPropertyPage_Activate() As Integer Implements IComPropertyPage.Activate
        ' ArcMap hosts this control's window as the page content. The handle is passed as a 32-bit
        ' integer.
        Return m_frmPage.picPropPage.Handle.ToInt32
    End Function
    Private Function IComPropertyPage_Applies(ByVal Objects As ISet) As Boolean Implements IComPropertyPage.Applies
        'no need to implement - we will always display the renderer symbology page,
        'not individual symbol property pages (via symbol selectors in the custom interface)
    End Function
    Private Sub IComPropertyPage_Apply() Implements IComPropertyPage.Apply
        'this is the PropertyForm_Apply event
        'we want to change the displayed renderer and then force it to redraw
        'in the custom GUI, changes are applied automatically to the renderer
        'and displayed without executing additional code, so in this case we
        'will just call the initRenderer method to (re)display the custom GUI
        'based on renderer values
        Try
            ' If SetObjects has not yet found a plan renderer, m_pRend is still Nothing when
            ' passed here.
            m_frmPage.InitRenderer(m_pRend)
        Catch ex As Exception
            MsgBox("Error in IComPropertyPage_Apply. Error number: " & Err.Number & _
                " Description: " & Err.Description, MsgBoxStyle.Information, "Apply")
        End Try
    End Sub
    Private Sub IComPropertyPage_Cancel() Implements IComPropertyPage.Cancel
        'no need to implement; the property page will not offer a Cancel button and will
        'not undo changes
    End Sub
    Private Sub IComPropertyPage_Deactivate() Implements IComPropertyPage.Deactivate
        'no need to implement - forms are already 'deactivated' as necessary
    End Sub
    Private ReadOnly Property IComPropertyPage_Height() As Integer Implements IComPropertyPage.Height
        Get
            Return m_iHeight
        End Get
    End Property
    Private ReadOnly Property IComPropertyPage_HelpContextID(ByVal controlID As Integer) As Integer Implements IComPropertyPage.HelpContextID
        Get
            'no need to implement; this page provides no context-sensitive help
        End Get
    End Property
    Private ReadOnly Property IComPropertyPage_HelpFile() As String Implements IComPropertyPage.HelpFile
        Get
            'no need to implement; this page does not use a help file
        End Get
    End Property
    Private ReadOnly Property IComPropertyPage_IsPageDirty() As Boolean Implements IComPropertyPage.IsPageDirty
        Get
            'always implies changes have been made while the page is displayed
            IComPropertyPage_IsPageDirty = True
        End Get
    End Property
    Private WriteOnly Property IComPropertyPage_PageSite() As IComPropertyPageSite Implements IComPropertyPage.PageSite
        Set(ByVal Value As IComPropertyPageSite)
            ' The site is kept by the form rather than by this class.
            m_frmPage.setPageSite(Value)
        End Set
    End Property
    Private Property IComPropertyPage_Priority() As Integer Implements IComPropertyPage.Priority
        Get
            'no need to implement; this page does not require a priority number
        End Get
        Set(ByVal Value As Integer)
            'no need to implement; this page does not require a priority number
        End Set
    End Property
    Private Property IComPropertyPage_Title() As String Implements IComPropertyPage.Title
        Get
            IComPropertyPage_Title = m_sTitle
        End Get
        Set(ByVal Value As String)
            ' This changes only the returned title, not the form's caption.
            m_sTitle = Value
        End Set
    End Property
    Private ReadOnly Property IComPropertyPage_Width() As Integer Implements IComPropertyPage.Width
        Get
            IComPropertyPage_Width = m_iWidth
        End Get
    End Property
    '
    'IPropertyPageContext  Implementation
    '
    Private ReadOnly Property IPropertyPageContext_Priority() As Integer Implements IPropertyPageContext.Priority
        Get
            'no need to implement; this page provides no priority number
        End Get
    End Property

    Private Sub IComPropertyPage_SetObjects(ByVal Objects As ISet) Implements IComPropertyPage.SetObjects
        'called immediately after Apply event, so this is the subroutine
        'that should ACTUALLY implement the change being applied
        'BUT, since we haven't defined our own renderer, REALLY should be
        'retrieving the renderer, displaying it in the custom GUI, and
        'NOT re-implementing it, as we would with a standard renderer

        'NOTES:
        'ArcMap passes a set of objects, instead of a single object.
        'Here we iterate through the set of objects until finding one
        'that implements the IFeatureRenderer interface (and hopefully the
        'only one), then performs all normal processing on this renderer.
        On Error GoTo ErrorHandler
        ' An empty set leaves the current renderer and form untouched.
        If Objects.Count <= 0 Then Exit Sub
        'Iterate through and process the renderer provided in the objectset
        Dim pRenderer As Object
        ' Reset must come first so the search starts at the first object. Non-renderer objects are
        ' skipped, and the first feature renderer found is used.
        Objects.Reset()
        pRenderer = Objects.Next()
        Do While Not TypeOf pRenderer Is IFeatureRenderer
            pRenderer = Objects.Next()
        Loop
        'Only process *District Renderers*
        If TypeOf pRenderer Is IPlanRenderer Then
            m_pRend = pRenderer

            'Set the renderer's SymbologyType, retrieved earlier when the Symbology tab
            'was selected (form opened), in CreateCompatibleObject below
            m_pRend.SymbologyType = m_iSymbologyType    'set by CreateCompatibleObject below

            'display the renderer values in the custom GUI
            m_frmPage.InitControls(m_pRend)
        End If
        pRenderer = Nothing
        Exit Sub
ErrorHandler:
        MsgBox("Error in IComPropertyPage_SetObjects. Error number: " & Err.Number & _
            " Description: " & Err.Description, MsgBoxStyle.Information, "Set Objects")
    End Sub

    Private Sub IComPropertyPage_Show() Implements IComPropertyPage.Show
        'shows the picPropPage control on the form
        m_frmPage.picPropPage.Visible = True
    End Sub
    Private Sub IComPropertyPage_Hide() Implements IComPropertyPage.Hide
        'hides the picPropPage control on the form
        m_frmPage.picPropPage.Visible = False
    End Sub
    Private Function IPropertyPageContext_Applies(ByVal unkArray As Object) As Boolean Implements IPropertyPageContext.Applies
        'no need to implement - we will always allow page to be changed,
        'according to the renderer
    End Function

    Private Sub IPropertyPageContext_Cancel() Implements IPropertyPageContext.Cancel
        'not called- the PropertyPage's Cancel method implements the cancel
    End Sub
    ''' <summary>
    ''' A kind that is not an IPlanRenderer returns Nothing, and the cached type is left as it was.
    ''' </summary>
    Private Function IPropertyPageContext_CreateCompatibleObject(ByVal kind As Object) As Object Implements IPropertyPageContext.CreateCompatibleObject
        'kind will hold a reference to the renderer according to which the
        'PropertyPage's values are compatible
        'NOTES:
        'We cannot and need not test the object for the correct class
        'as objects of only the enabling feature class will have the property page
        'available for them
        'The current renderer is compatible with our GUI created originally
        'with a DistrictRenderer - no need to create anything else
        On Error GoTo ErrorHandler
        Dim pPlanRenderer As IPlanRenderer
        If TypeOf kind Is IPlanRenderer Then
            pPlanRenderer = kind

            'retrieve and SAVE the renderer's Symbologytype, which will
            'be set when SetObjects is called later
            m_iSymbologyType = pPlanRenderer.SymbologyType

            'need to return the same object passed in
            IPropertyPageContext_CreateCompatibleObject = kind

        End If
        pPlanRenderer = Nothing
        Exit Function
ErrorHandler:
        MsgBox("Error in IPropertyPageContext_CreateCompatibleObject. Error number: " & Err.Number & _
            " Description: " & Err.Description, MsgBoxStyle.Information, "Compatible Object")
    End Function
    Private Function IPropertyPageContext_GetHelpFile(ByVal controlID As Integer) As String Implements IPropertyPageContext.GetHelpFile
        'not used
    End Function
    Private Function IPropertyPageContext_GetHelpId(ByVal controlID As Integer) As Integer Implements IPropertyPageContext.GetHelpId
        'not used
    End Function
    Private Sub IPropertyPageContext_QueryObject(ByVal theObject As Object) Implements IPropertyPageContext.QueryObject
        'not used
    End Sub

    Private Function IRendererPropertyPage_CanEdit(ByVal obj As IFeatureRenderer) As Boolean Implements IRendererPropertyPage.CanEdit
        'only handle District Renderers for this enabling feature class
        If TypeOf obj Is IPlanRenderer Then IRendererPropertyPage_CanEdit = True

    End Function
    Private ReadOnly Property IRendererPropertyPage_ClassID() As ESRI.ArcGIS.esriSystem.UID Implements IRendererPropertyPage.ClassID
        Get
            'set the UID for this Property Page Object
            Dim ClassID As New ESRI.ArcGIS.esriSystem.UID

            ' This must match the Guid attribute on this class.
            ClassID.Value = "{566A6BB8-0300-4d0b-BB4B-F966B6C6187B}"
            IRendererPropertyPage_ClassID = ClassID
            ClassID = Nothing
        End Get
    End Property
    Private ReadOnly Property IRendererPropertyPage_Description() As String Implements IRendererPropertyPage.Description
        Get
            'appears as Tooltip in display
            IRendererPropertyPage_Description = "Change District colors"
        End Get
    End Property
    Private ReadOnly Property IRendererPropertyPage_Name() As String Implements IRendererPropertyPage.Name
        Get
            'appears in the Show: combo
            IRendererPropertyPage_Name = "District Colors"
        End Get
    End Property
    Private ReadOnly Property IRendererPropertyPage_PreviewImage() As Integer Implements IRendererPropertyPage.PreviewImage
        Get
            Dim picPrev As System.Drawing.Bitmap
            ' Under Option Strict Off this is an implicit conversion. It throws if the image is
            ' not a Bitmap.
            picPrev = m_frmPage.picPreview.Image
            ' GetHbitmap creates a new GDI bitmap on every call, and only its handle is returned.
            IRendererPropertyPage_PreviewImage = picPrev.GetHbitmap.ToInt32

        End Get
    End Property
    Private ReadOnly Property IRendererPropertyPage_RendererClassID() As ESRI.ArcGIS.esriSystem.UID Implements IRendererPropertyPage.RendererClassID
        Get
            'specify the UID to be used when a new renderer is created,
            'and our property page is shown and selected
            'Since a renderer is automatically created, we should
            'never have the situation in which this property is called
            'but will no longer have an object; the current code will
            'return an initialized UID
            Dim ClassID As New ESRI.ArcGIS.esriSystem.UID

            ' The ProgID is reported only after SetObjects has accepted a plan renderer. Before
            ' that, an empty UID is returned.
            If m_pRend IsNot Nothing Then
                ' A UID accepts a ProgID string as well as a GUID string.
                ClassID.Value = "pelvaVan.DistrictRenderer"
                IRendererPropertyPage_RendererClassID = ClassID
            Else
                'report no classID
                IRendererPropertyPage_RendererClassID = ClassID

            End If
            ClassID = Nothing


        End Get
    End Property
    Private ReadOnly Property IRendererPropertyPage_Type() As String Implements IRendererPropertyPage.Type
        Get
            IRendererPropertyPage_Type = "District Renderer"
        End Get
    End Property

End Class
