' Publishes the current districting plan to ArcGIS Online as a layer package. OnClick first checks
' for an existing sign-in through AGOLSignIn. Without one, it requests a single sign-on token and
' then checks again with a fresh AGOLSignIn. Once a sign-in succeeds, displayPublishForm builds
' the package with PackageLayer and, if a path comes back, opens the publish details dialog with
' the token, user name, path and type strings. OnCreate supplies the application hook and
' extension that the package tool receives.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports System.Windows.Forms
Imports PublishToArcGISOnlineUI
<ProgId("SharePlanPackage_NET.SharePlanPackage"), Guid("32381AFD-B852-4B39-AF04-EAF2E0EF095C")> _
Public Class SharePlanPackage
    Implements ESRI.ArcGIS.SystemUI.ICommand

    '''---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Call cleanup code during termination.
    ''' </summary>
    '''
    '''
    '''---------------------------------------------------------------------------------------
    Protected Overloads Overrides Sub Finalize()
        ' Clears the stored references before the base finalizer runs.
        Class_Terminate_Renamed()

        MyBase.Finalize()
    End Sub

    '    DistrictingExtension - IDxExtension
    Private m_pDxExtension As pelvaVan.IDxExtension

    '    arcMap.Application - IApplication
    Private m_pApp As IApplication

    Private m_pMxDoc As IMxDocument
    Private m_pMouseCursor As IMouseCursor = New MouseCursorClass()

    ''' <summary>
    ''' Releases the extension and application references; the document and cursor fields are not
    ''' cleared here.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        'set the hook to nothing
        m_pDxExtension = Nothing
        m_pApp = Nothing
    End Sub

    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Publish Plan..."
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

    ''' <summary>
    ''' Enabled only outside an edit session. Any EditState other than esriDxStateNotEditing turns it
    ''' off, not just esriDxStateEditing. It also needs an enabled extension and a valid plan.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Starts False; the whole test runs only for a non-null extension, and every Exit
            ' Property inside it leaves the command disabled.
            ICommand_Enabled = False

            Dim pDxEdit As pelvaVan.IDxEdit

            If Not m_pDxExtension Is Nothing Then
                pDxEdit = m_pDxExtension

                Dim pDxExtConfig As IExtensionConfig = m_pDxExtension
                If pDxExtConfig.State <> esriExtensionState.esriESEnabled Then Exit Property

                If m_pDxExtension.IsValid = False Then Exit Property
                If pDxEdit.EditState <> pelvaVan.esriDxEditState.esriDxStateNotEditing Then Exit Property  ' don't save unless not editing

                ICommand_Enabled = True
            End If
        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Publish Plan"
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Publish Plan"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Publish Plan"
        End Get
    End Property

    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        'First, try logging into ArcGIS Online using Agol.dll that comes with Maps for Esri
        Dim signedInUser As AGOLSignIn = New AGOLSignIn()

        ' A user who is already signed in skips the single sign-on step entirely.
        If signedInUser.IsSignedIn() Then
            displayPublishForm(signedInUser)
        Else
            'If not, try logging into ArcGIS Online using Single Sign-on
            Dim sso As ESRI.ArcGIS.SystemUI.IArcGISSingleSignon = New ESRI.ArcGIS.SystemUI.ArcGISSingleSignonClass()
            ' The returned token is discarded; only the sign-in the call produces matters, and it
            ' is picked up by the new AGOLSignIn below.
            sso.GetToken(0, "", "", 20160, "")

            'If not, try logging into ArcGIS Online using Agol.dll that comes with Maps for Esri now that 
            'we are signed into AGO through our SSO portal.
            signedInUser = New AGOLSignIn()

            ' If the user is still not signed in, the click ends with no message and no form.
            If signedInUser.IsSignedIn() Then
                displayPublishForm(signedInUser)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the layer package and, when a path comes back, shows the modal publish dialog
    ''' prefilled for that package.
    ''' </summary>
    Private Sub displayPublishForm(ByVal arcgisOnlineInfo As AGOLSignIn)
        Dim packageTool As PackageLayer = New PackageLayer(m_pApp, m_pDxExtension)
        ' An empty or Nothing path skips the dialog, so no publish form opens without a package.
        Dim PathtoPackageLayer As String = packageTool.g()

        If Not String.IsNullOrEmpty(PathtoPackageLayer) Then
            Dim myToken As String = ""
            Dim myUrl As String = ""
            Dim mySignInUser As String = ""
            Dim myPropertyView As Integer = 0
            Dim myDataType As String = "Layer Package"
            Dim myFileTypes As String = "Data, Layer Package,ArcMap, ArcGlobe, ArcGIS Explorer, lpk"

            ' Token and user name come from the same sign-in object that passed IsSignedIn in
            ' OnClick.
            myToken = arcgisOnlineInfo.Token
            mySignInUser = arcgisOnlineInfo.Username()

            ' Using disposes the dialog as soon as ShowDialog returns, whichever way it was
            ' closed.
            Using myPublishForm As New frmPublishDetails(myToken, mySignInUser, PathtoPackageLayer, myUrl, myDataType, myFileTypes)
                myPublishForm.ShowDialog()
            End Using
        End If
    End Sub

    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' Reading Document requires the hook to be an IApplication; a hook of another type fails
        ' here at creation rather than at click time.
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

End Class
