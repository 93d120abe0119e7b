' Builds a layer package from the current plan's geography. It either saves the package in a
' folder the user picks or publishes it to ArcGIS Online with the credentials typed into the form.
' The submit handler drives the flow: it exports the plan geography layer to a temporary shapefile
' and adds the plan statistics fields. It then wraps that shapefile in a rendered feature layer,
' saves it as a .lyr in the user's application data folder, and runs the Package Layer
' geoprocessing tool on that .lyr. For online sharing the resulting .lpk goes to the Share Package
' tool, and the temporary files are deleted afterwards.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports pelvaVan
Imports esriDistGenPlan
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Public Class frmSharePackageLayer

    ''Required .. ArcMap application object
    Private m_pApp As IApplication
    Private m_pDxExtension As IDxExtension
    Private m_pMxDoc As IMxDocument

    Private m_pMouseCursor As IMouseCursor

    ''' <summary>
    ''' Set once in the constructor from the extension's plan; the shapefile, layer and package
    ''' names used below all derive from its PlanName.
    ''' </summary>
    Private m_pPlanProp As IPlanProperties
    Private m_pPlan As IPlan
    ''' <summary>
    ''' Set only by the Browse button; it stays Nothing until a folder is chosen and is cleared
    ''' again at the end of each submit.
    ''' </summary>
    Private m_sShapefilePath As String
    Private m_sShapefilename As String
    Private m_sCompleteFileName As String
    Private response As String

    Public Sub New(ByVal pApp As IApplication, ByVal pDoc As IMxDocument, ByVal pDxExt As IDxExtension)

        ''Required Call for Windows Form Designer support
        InitializeComponent()

        ''Required...assign reference
        m_pApp = pApp
        m_pDxExtension = pDxExt
        m_pMxDoc = pDoc
        m_pPlanProp = m_pDxExtension.Plan
        m_pMouseCursor = New MouseCursor

    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the same form instance and its field values can be shown again.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()

    End Sub

    Private Sub SubmitButton_Click(sender As System.Object, e As System.EventArgs) Handles SubmitButton.Click
        m_pMouseCursor.SetCursor(2)
        If (LocalRadioButton.Checked) Then
            If (m_sShapefilePath Is Nothing) Then
                MessageBox.Show("Please specify the path to store the Layer Package.")
                Exit Sub
            End If
        ElseIf (AGOnlineRB.Checked) Then
            ' Comparing a String to Nothing with = treats Nothing as an empty string, so an empty
            ' text box fails this check.
            If (UsernameTB.Text = Nothing) Then
                MessageBox.Show("Please fill out the username")
                Exit Sub
            ElseIf (passwordTB.Text = Nothing) Then
                MessageBox.Show("Please fill out the password")
                Exit Sub
            End If
        End If

        Dim pFC As IFeatureClass
        Dim pStepProgress As IStepProgressor
        Dim pProgDlgFact As IProgressDialogFactory
        Dim pProgDlg As IProgressDialog2
        Dim pTrackCancel As ITrackCancel

        pProgDlgFact = New ProgressDialogFactory
        pTrackCancel = New CancelTracker
        ' The form is hidden before the progress dialog opens, so only the progress dialog is
        ' visible while the package is built.
        Me.Hide()

        pStepProgress = pProgDlgFact.Create(pTrackCancel, 0)
        pProgDlg = pStepProgress

        pProgDlg.CancelEnabled = False
        pProgDlg.Animation = ESRI.ArcGIS.Framework.esriProgressAnimationTypes.esriProgressSpiral
        pProgDlg.Title = "Creating Layer Package"
        pStepProgress.MaxRange = 8
        pProgDlg.ShowDialog()

        pStepProgress.Show()

        If (LocalRadioButton.Checked) Then
            ' The shapefile name is the plan name plus the current millisecond (0–999); for
            ' example, plan "North" at .457 seconds gives "North457.shp". Any leftover files with
            ' that name are removed first.
            Dim currentTimes As Integer = Date.Now.Millisecond
            Dim shapefilename As String = m_pPlanProp.PlanName & CStr(currentTimes) & ".shp"
            Dim completeFilename = IO.Path.Combine(m_sShapefilePath, shapefilename)

            Call FileCleanUp(completeFilename)

            pFC = Me.CreateShapefile(m_sShapefilePath, shapefilename)
            If (pFC IsNot Nothing) Then

                ' AddShapefile does not read its first argument; it names the layer and its .lyr
                ' after PlanName, and PackageLayer needs that .lyr, so this call must come before
                ' packaging.
                Call AddShapefile(m_sShapefilename, pFC)

                pStepProgress.Message = "Creating Layer Package..."
                pStepProgress.Step()
                Dim packagename As String = m_sShapefilePath & "\" & m_pPlanProp.PlanName & ".lpk"
                ' Passing 2 selects the "Current" package version in PackageLayer.
                Call Me.PackageLayer(m_pPlanProp.PlanName, packagename, m_sShapefilePath, 2)

                ' Success is reported only if the .lpk file exists; a tool failure shows its own
                ' message inside PackageLayer.
                If System.IO.File.Exists(packagename) Then
                    MessageBox.Show("Layer Package " + m_pPlanProp.PlanName + ".lpk" + " has been saved in " + m_sShapefilePath)
                End If
                ' Removes the shapefile with its sidecar files, then the .lyr in application data;
                ' in the local case the .lpk is kept as the result.
                Call FileCleanUp(completeFilename)
                Call FileCleanUp(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\" + m_pPlanProp.PlanName + ".lyr")
            End If
        ElseIf (AGOnlineRB.Checked) Then
            'make the shapefile
            Dim DocumentsFilepath As String = Nothing

            ' Online publishing builds the package in Documents\ArcGIS\DX instead of a user-chosen
            ' folder.
            DocumentsFilepath = GetUserDocumentsLocation()

            Dim currentTimes As Integer = Date.Now.Millisecond
            Dim shapefilename As String = m_pPlanProp.PlanName & CStr(currentTimes) & ".shp"
            Dim completeFilename = IO.Path.Combine(DocumentsFilepath, shapefilename)

            Call FileCleanUp(completeFilename)

            pFC = Me.CreateShapefile(DocumentsFilepath, shapefilename)
            If (pFC IsNot Nothing) Then

                Call AddShapefile(m_sShapefilename, pFC)

                pStepProgress.Message = "Publishing Layer Package..."
                pStepProgress.Step()
                Dim packagename As String = DocumentsFilepath & "\" & m_pPlanProp.PlanName & ".lpk"
                Call Me.PackageLayer(m_pPlanProp.PlanName, packagename, DocumentsFilepath, 2)

                If System.IO.File.Exists(packagename) Then
                    Call SharePackage(DocumentsFilepath & "\" & m_pPlanProp.PlanName & ".lpk")
                End If
                Call FileCleanUp(completeFilename)
                Call FileCleanUp(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\" + m_pPlanProp.PlanName + ".lyr")
                ' Because a .lpk name contains no ".shp", the sidecar checks in FileCleanUp
                ' resolve to the same path and delete nothing further.
                Call FileCleanUp(DocumentsFilepath & "\" & m_pPlanProp.PlanName & ".lpk")
            End If

        End If

        pStepProgress.Step()
        pProgDlg.HideDialog()
        m_pMouseCursor.SetCursor(0)

        ' With the path field cleared, the next local submit asks for a folder again through
        ' Browse, even though LocalTextBox still shows the old path.
        pFC = Nothing
        m_sShapefilename = Nothing
        m_sCompleteFileName = Nothing
        m_sShapefilePath = Nothing
    End Sub

    ''' <summary>
    ''' Copies the plan geography layer's feature class into a new shapefile, then adds the fields
    ''' of the plan statistics table. Returns Nothing when the utility creates no feature class; in
    ''' that case the caller skips packaging.
    ''' </summary>
    Private Function CreateShapefile(ByVal path As String, ByVal filename As String) As IFeatureClass
        Dim createShapefileUtility As New CreateShapefileUtility
        Dim pInFeatureClass As IFeatureClass
        Dim pFC As IFeatureClass
        Dim pTable As ITable
        Dim pGeoDataset As IGeoDataset
        Dim pFeatWorkspace As IFeatureWorkspace

        m_pPlan = m_pDxExtension.Plan

        Dim pLayer As IFeatureLayer = UtilityFunctions.GetPlanGeographyLayer(m_pApp, m_pPlanProp)

        pInFeatureClass = pLayer.FeatureClass
        pFC = createShapefileUtility.CreateShapefile(pInFeatureClass, path, filename)

        If (pFC IsNot Nothing) Then

            pFeatWorkspace = m_pDxExtension.Workspace

            pTable = pFeatWorkspace.OpenTable(m_pPlanProp.PlanStatsTable)
            pGeoDataset = pLayer
            Call createShapefileUtility.AddFields(pFC, pTable)

        End If

        createShapefileUtility = Nothing
        pFeatWorkspace = Nothing
        pTable = Nothing

        Return pFC

    End Function

    ''' <summary>
    ''' Puts the new shapefile into a feature layer named after the plan and deletes its zero-area
    ''' features. It then applies the plan renderer and saves the layer to &lt;application
    ''' data&gt;\&lt;PlanName&gt;.lyr, which is the file PackageLayer reads.
    ''' </summary>
    Private Sub AddShapefile(ByVal sShapefilename As String, ByRef pNewShapefile As IFeatureClass)

        Dim pFeatureLayer As IFeatureLayer
        Dim pLayerGeneralProps As ILayerGeneralProperties

        Dim pQueryFilter As IQueryFilter
        Dim pCursor As ICursor
        Dim pRow As IRow

        pFeatureLayer = New FeatureLayer

        pFeatureLayer.FeatureClass = pNewShapefile
        pFeatureLayer.Name = m_pPlanProp.PlanName

        pLayerGeneralProps = pFeatureLayer
        pLayerGeneralProps.LayerDescription = pFeatureLayer.Name


        pQueryFilter = New QueryFilter

        pQueryFilter.SubFields = "*"
        ' The concatenation yields the clause "SHAPE_Area = 0"; the value is read again inside the
        ' loop before each delete.
        pQueryFilter.WhereClause = "SHAPE_Area = " & 0


        pCursor = pFeatureLayer.FeatureClass.Search(pQueryFilter, False)
        pRow = pCursor.NextRow


        ' Each matching row is deleted one at a time through IRow.Delete while the cursor
        ' advances.
        Do Until pRow Is Nothing

            If (pRow.Value(pRow.Fields.FindField("SHAPE_Area")) = 0) Then
                Call pRow.Delete()
            End If

            pRow = pCursor.NextRow
        Loop

        Call UtilityFunctions.CreateRenderer(pFeatureLayer, m_pPlanProp, True)

        ' For example, plan "North" gives "...\North.lyr". PackageLayer rebuilds this same path
        ' from the plan name, so the two expressions must stay in step.
        Dim sSdeLayerFileName As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & pFeatureLayer.Name & ".lyr"

        Dim pLayerFile As ILayerFile
        pLayerFile = New LayerFile
        ' Removes any earlier .lyr of the same name before LayerFile.New creates the file.
        Call FileCleanUp(sSdeLayerFileName)
        pLayerFile.New(sSdeLayerFileName)

        pLayerFile.ReplaceContents(pFeatureLayer)
        pLayerFile.Save()

        ' Releases the COM cursor immediately instead of waiting for garbage collection.
        If Not (pCursor Is Nothing) Then Marshal.FinalReleaseComObject(pCursor)
        pFeatureLayer = Nothing

    End Sub

    ''' <summary>
    ''' Packages the .lyr found by name in application data into outputfilename; the pathname
    ''' argument is not read. A num of 1 requests version "9.3.1" and 2 requests "Current"; any
    ''' other value leaves the tool's version unset.
    ''' </summary>
    Private Sub PackageLayer(ByRef pinputfileName As String, ByVal outputfilename As String, ByVal pathname As String, ByVal num As Integer)
        Dim Target = outputfilename
        Dim res As Boolean
        res = System.IO.File.Exists(Target)

        ' An existing package is deleted before the tool runs, in addition to the OverwriteOutput
        ' setting below.
        If res = True Then
            System.IO.File.Delete(Target)
        End If

        Dim pPackageLayer As New ESRI.ArcGIS.DataManagementTools.PackageLayer
        Dim messages As IGPMessages

        pPackageLayer.in_layer = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\" + pinputfileName + ".lyr"
        pPackageLayer.output_file = Target
        ' CStr(False) gives the text "False", so the tool packages the layer's data as it stands.
        pPackageLayer.convert_arcsde_data = CStr(False)
        pPackageLayer.convert_data = CStr(False)

        If (num = 1) Then
            pPackageLayer.version = "9.3.1"
        ElseIf (num = 2) Then
            pPackageLayer.version = "Current"
        End If

        Dim gp As New Geoprocessor
        gp.ResetEnvironments()
        gp.OverwriteOutput = True

        ' Any exception is reduced to a generic message; callers detect success only by checking
        ' whether the output file exists.
        Try
            messages = gp.Validate(pPackageLayer, True)

            gp.Execute(pPackageLayer, Nothing)
        Catch ex As Exception
            MessageBox.Show("Package Layer Error!")
        End Try


    End Sub

    ''' <summary>
    ''' Uploads the given package with the form's username and password through the Share Package
    ''' tool. On any exception it shows an error and deletes the package.
    ''' </summary>
    Private Sub SharePackage(ByVal layerPackageName As String)


        Dim pSharePackage As New ESRI.ArcGIS.DataManagementTools.SharePackage
        Dim messages As IGPMessages

        pSharePackage.in_package = layerPackageName
        pSharePackage.tags = "fake"
        pSharePackage.summary = "summary"

        ' Repeats the credential checks from the submit handler, so this method also works if it
        ' is called by itself.
        If (UsernameTB.Text = Nothing) Then
            MessageBox.Show("Please fill out the username")
            Exit Sub

        ElseIf (passwordTB.Text = Nothing) Then
            MessageBox.Show("Please fill out the password")
            Exit Sub
        End If

        pSharePackage.username = UsernameTB.Text
        pSharePackage.password = passwordTB.Text

        Dim gp As New Geoprocessor
        gp.ResetEnvironments()


        Try
            messages = gp.Validate(pSharePackage, True)
            gp.Execute(pSharePackage, Nothing)
            ' The success message appears only after Execute returns without throwing.
            Me.Hide()
            MessageBox.Show("Layer Package has been published online successfully.")
        Catch ex As Exception
            MessageBox.Show("Share Package Error!")
            Call FileCleanUp(layerPackageName)

        End Try


    End Sub

    ''' <summary>
    ''' Returns True if any feature layer in the focus map comes from the given shapefile path,
    ''' compared case-insensitively. The path is built as workspace path plus dataset name plus
    ''' ".shp"; for example, "C:\Data" and "North457" give "C:\Data\North457.shp". The loop keeps
    ''' going after a match.
    ''' </summary>
    Private Function FileInArcMap(ByRef sCurrShapeFileName As Object) As Boolean

        Dim pFeatLyr As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pDS As IDataset
        Dim I As Integer
        Dim pworkspace As IWorkspace
        Dim pLayerFilename As String
        Dim workspaceName As String
        Dim shapefileNames As String
        Dim bFileInArcMap As Boolean = False

        Dim pMap As IMap = m_pMxDoc.FocusMap

        For I = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(I) Is IFeatureLayer Then
                pFeatLyr = pMap.Layer(I)
                pFC = pFeatLyr.FeatureClass
                ' TO GET THE SHAPEFILE PATH, Cast IDataset to IWorkspace...
                pDS = pFC
                pworkspace = pDS.Workspace
                ' ...AND USE THE IWorkspace.PathName PROPERTY
                ' TO GET THE PATH TO YOUR SHAPEFILE.
                pLayerFilename = pDS.Name
                workspaceName = pworkspace.PathName
                shapefileNames = IO.Path.Combine(workspaceName, pLayerFilename)
                shapefileNames = shapefileNames & ".shp"
                If UCase(shapefileNames) = UCase(sCurrShapeFileName) Then
                    bFileInArcMap = True
                End If
            End If
        Next I

        FileInArcMap = bFileInArcMap

        pFeatLyr = Nothing
        pFC = Nothing
        pDS = Nothing
        pFeatLyr = Nothing
        pworkspace = Nothing

    End Function

    ''' <summary>
    ''' The selected folder goes into both the text box and the path field; the submit handler
    ''' checks only the field.
    ''' </summary>
    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Dim folderDlg As New FolderBrowserDialog
        folderDlg.Description = "Choose path to save Layer Package"
        folderDlg.RootFolder = Environment.SpecialFolder.MyComputer

        If folderDlg.ShowDialog = DialogResult.OK Then
            LocalTextBox.Text = folderDlg.SelectedPath
            m_sShapefilePath = folderDlg.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Reads the user's "Personal" shell folder from the current user's registry hive, appends
    ''' \ArcGIS\DX and creates that folder if it is missing. If the registry read returns Nothing,
    ''' concatenation treats it as empty and the result is just "\ArcGIS\DX".
    ''' </summary>
    Private Function GetUserDocumentsLocation() As String

        Dim sAppData As String = Nothing

        Dim oRegObj As New RegistryObject

        If Not oRegObj Is Nothing Then
            sAppData = oRegObj.RegRead(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Personal", Nothing, Nothing)
        End If

        sAppData = sAppData & "\ArcGIS\DX"
        If System.IO.Directory.Exists(sAppData) Then
        Else
            System.IO.Directory.CreateDirectory(sAppData)
        End If

        Return sAppData

    End Function

    ''' <summary>
    ''' Deletes a file and, only when that file existed, its shapefile sidecars. The sidecar names
    ''' come from replacing ".shp" in the name; for example, "C:\X\North457.shp" also removes .dbf,
    ''' .shx, .prj, .ain, .aih, .sbn and .sbx. The variable names are reused for the second group of
    ''' extensions.
    ''' </summary>
    Private Sub FileCleanUp(ByVal filename As String)

        If System.IO.File.Exists(filename) Then
            System.IO.File.Delete(filename)
            Dim filenameDbf As String = Replace(filename, ".shp", ".dbf")
            Dim fileNameShx As String = Replace(filename, ".shp", ".shx")
            Dim filenamePrj As String = Replace(filename, ".shp", ".prj")

            If System.IO.File.Exists(filenameDbf) Then
                System.IO.File.Delete(filenameDbf)
            End If

            If System.IO.File.Exists(fileNameShx) Then
                System.IO.File.Delete(fileNameShx)
            End If

            If System.IO.File.Exists(filenamePrj) Then
                System.IO.File.Delete(filenamePrj)
            End If

            filenameDbf = Replace(filename, ".shp", ".ain")
            fileNameShx = Replace(filename, ".shp", ".aih")
            filenamePrj = Replace(filename, ".shp", ".sbn")
            Dim filenameSdx As String = Replace(filename, ".shp", ".sbx")

            If System.IO.File.Exists(filenameDbf) Then
                System.IO.File.Delete(filenameDbf)
            End If

            If System.IO.File.Exists(fileNameShx) Then
                System.IO.File.Delete(fileNameShx)
            End If

            If System.IO.File.Exists(filenamePrj) Then
                System.IO.File.Delete(filenamePrj)
            End If

            If System.IO.File.Exists(filenameSdx) Then
                System.IO.File.Delete(filenameSdx)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Acts only when this button becomes checked; when it is unchecked, the other radio button's
    ''' handler switches the inputs back.
    ''' </summary>
    Private Sub LocalRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocalRadioButton.CheckedChanged
        If (LocalRadioButton.Checked) Then
            LocalTextBox.Enabled = True
            BrowseButton.Enabled = True
            UsernameTB.Enabled = False
            passwordTB.Enabled = False
        End If

    End Sub

    Private Sub AGOnlineRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AGOnlineRB.CheckedChanged
        If (AGOnlineRB.Checked) Then
            UsernameTB.Enabled = True
            passwordTB.Enabled = True
            LocalTextBox.Enabled = False
            BrowseButton.Enabled = False
        End If
    End Sub

End Class
