' Builds an ArcGIS layer package (.lpk) of the current plan in the user's TEMP folder and returns
' its path. g drives the sequence. CreateShapefile copies the plan geography schema into a new
' shapefile and adds fields from the plan statistics table. AddShapefile drops zero-area features,
' symbolises the layer and saves it as PlanName.lyr in the application-data folder. Package then
' runs the Package Layer geoprocessing tool on that .lyr, rebuilding its path from the plan name
' alone, so AddShapefile must keep naming the layer after the plan. Afterwards the temporary
' shapefile and .lyr are deleted.
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports pelvaVan
Imports esriDistGenPlan

Public Class PackageLayer
    Private m_pApp As IApplication
    Private m_pPlanProp As IPlanProperties
    Private m_pPlan As IPlan
    Private m_pDxExtension As IDxExtension
    Sub New(ByVal pApp As IApplication, ByVal pDxExt As IDxExtension)
        m_pApp = pApp
        m_pDxExtension = pDxExt
        ' DirectCast needs the extension's plan object to implement IPlanProperties; otherwise the
        ' constructor throws InvalidCastException.
        m_pPlanProp = DirectCast(m_pDxExtension.Plan, IPlanProperties)
    End Sub
    ''' <summary>
    ''' Returns the full .lpk path, or an empty string when Package reports failure. Exceptions are
    ''' shown in a message box and not rethrown.
    ''' </summary>
    Public Function g() As String
        Dim sPackage As String = ""
        Dim pProgDialog As IProgressDialog2 = Nothing
        Try
            Dim pNewFC As IFeatureClass
            Dim pStepPro As IStepProgressor
            Dim pProgDialogFact As IProgressDialogFactory
            Dim pTrackCan As ITrackCancel

            pProgDialogFact = New ProgressDialogFactory
            pTrackCan = New CancelTracker
            pStepPro = pProgDialogFact.Create(pTrackCan, 0)
            pProgDialog = pStepPro

            With pProgDialog
                ' With cancelling turned off, the run cannot be stopped from the progress dialog.
                .CancelEnabled = False
                .Animation = esriProgressAnimationTypes.esriProgressSpiral
                .Title = "Creating Layer Package"
            End With
            With pStepPro
                .MaxRange = 8
                pProgDialog.ShowDialog()
                .Show()
            End With

            Dim sPath As String = Nothing

            sPath = GetLocation()

            ' The millisecond (0 to 999) is appended to the temporary shapefile name. For example,
            ' plan Plan1 at 437 ms gives Plan1437.shp. A repeat of the same value reuses the name,
            ' which FileCleanUp clears first.
            Dim n As Integer = System.DateTime.Now.Millisecond
            Dim filename As String = m_pPlanProp.PlanName & n & ".shp"
            Dim psFilename As String = Path.Combine(sPath, filename)
            FileCleanUp(psFilename)
            pNewFC = CreateShapefile(sPath, filename)
            AddShapefile(filename, pNewFC)

            pStepPro.Message = "Creating Layer Package..."
            pStepPro.Step()

            ' The package path uses the plan name without the millisecond suffix, so each run
            ' replaces the plan's previous package in the same folder.
            sPackage = sPath & "\" & m_pPlanProp.PlanName & ".lpk"

            ' Package has already shown its own message on failure; the empty string tells the
            ' caller that no package exists.
            If Not Package(m_pPlanProp.PlanName, sPackage, sPath, 2) Then ' 1 = 9.3.1, 2 = Current
                sPackage = ""
            End If

            FileCleanUp(psFilename)
            ' Removes the .lyr written by AddShapefile. The path matches because that layer was
            ' named after the plan.
            FileCleanUp(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & m_pPlanProp.PlanName & ".lyr")

            pStepPro.Step()
            pProgDialog.HideDialog()

        Catch ex As Exception
            ' sPackage keeps whatever it held when the error hit: empty before the package path is
            ' built, and the .lpk path afterwards.
            If pProgDialog IsNot Nothing Then
                pProgDialog.HideDialog()
            End If
            MessageBox.Show("Error creating Layer Package!")
        End Try

        Return sPackage
    End Function

    Private Function Package(ByRef pinputfileName As String, ByVal outputfilename As String, ByVal pathname As String, ByVal num As Integer) As Boolean
        ' Tool parameters on the geoprocessing class are typed as Object, so the output path is
        ' passed through an Object variable.
        Dim pX As Object = outputfilename

        ' Deletes any earlier package at the target. For a non-.shp name, FileCleanUp removes just
        ' this one file.
        FileCleanUp(outputfilename)

        Dim gp As ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim m As ESRI.ArcGIS.DataManagementTools.PackageLayer

        '----- Link to Package Layer geoprocessing tool -----
        m = New ESRI.ArcGIS.DataManagementTools.PackageLayer

        '----- Add parameters -----
        With m
            .in_layer = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & pinputfileName & ".lyr"
            .output_file = pX
            .convert_arcsde_data = False
            .convert_data = False
            ' num 1 requests a 9.3.1-compatible package and 2 the current format. Any other value
            ' leaves version at the tool's default.
            If num = 1 Then
                .version = "9.3.1"
            ElseIf num = 2 Then
                .version = "Current"
            End If
        End With

        '----- Run the tool
        Dim pMessages As IGPMessages

        gp = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        gp.ResetEnvironments()
        ' ResetEnvironments clears settings left by earlier tools in the session, and
        ' OverwriteOutput lets Execute replace an existing output.
        gp.OverwriteOutput = True

        ' Validate with updateValues True lets the tool fill derived parameters before Execute. An
        ' exception from either call becomes a False return after a message.
        Try
            '----- Validate tool to get parameters ------
            pMessages = gp.Validate(m, True)

            '----- Execute tool -----
            gp.Execute(m, Nothing)
            Return True


        Catch ex As Exception
            MessageBox.Show("Package Layer Error!")
            Return False
        End Try


    End Function

    Private Function CreateShapefile(ByVal path As String, ByVal filename As String) As IFeatureClass
        Dim pZFact As New CreateShapefileUtility
        Dim pFC As IFeatureClass
        Dim pFws As IFeatureWorkspace
        Dim pTable As ITable
        Dim pGeoDS As IGeoDataset
        Dim pPlanFL As IFeatureLayer

        m_pPlan = m_pDxExtension.Plan

        pPlanFL = GetPlanGeographyLayer(m_pApp, m_pPlanProp)

        ' The new shapefile takes its schema from the plan geography feature class. If Nothing
        ' comes back, the statistics fields are skipped and Nothing is returned.
        pFC = pZFact.CreateShapefile((pPlanFL.FeatureClass), path, filename)

        If Not pFC Is Nothing Then

            pFws = m_pDxExtension.Workspace
            pTable = pFws.OpenTable(m_pPlanProp.PlanStatsTable)

            pGeoDS = CType(pPlanFL, IGeoDataset)

            ' Adds fields based on the plan statistics table, which is opened by name from the
            ' extension's workspace.
            pZFact.AddFields(pFC, pTable)
        End If
        pZFact = Nothing
        pFws = Nothing
        pTable = Nothing

        Return pFC

    End Function
    Private Sub AddShapefile(ByVal sShapefilename As String, ByRef pNewShapefile As IFeatureClass)
        Dim pNewFL As IFeatureLayer
        pNewFL = New FeatureLayerClass

        pNewFL.FeatureClass = pNewShapefile
        pNewFL.Name = m_pPlanProp.PlanName

        Dim pLayerGenprop As ILayerGeneralProperties
        pLayerGenprop = pNewFL
        pLayerGenprop.LayerDescription = pNewFL.Name

        Dim pQuery As IQueryFilter
        Dim pCursor As ICursor
        Dim pRow As IRow

        pQuery = New QueryFilter
        pQuery.SubFields = "*"
        ' Selects features whose SHAPE_Area is 0, and the loop re-checks each row's value before
        ' deleting it. The cursor is non-recycling (False), so each row is its own object when
        ' Delete is called.
        pQuery.WhereClause = "SHAPE_Area = " & 0

        pCursor = pNewFL.FeatureClass.Search(pQuery, False)
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            If pRow.Value(pRow.Fields.FindField("SHAPE_Area")) = 0 Then
                pRow.Delete()
            End If
            pRow = pCursor.NextRow
        Loop
        ' The renderer is applied before the layer is saved, so both the .lyr and the package
        ' carry the plan symbology.
        CreateRenderer(pNewFL, m_pPlanProp, True)

        Dim sLayerFile As String
        Dim pLayerFile As ILayerFile

        sLayerFile = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData _
            & "\" & pNewFL.Name & ".lyr"
        pLayerFile = New LayerFile

        ' Removes an existing PlanName.lyr first. New, ReplaceContents and Save must then run in
        ' this order to create the file, copy the layer into it and write it.
        FileCleanUp(sLayerFile)

        pLayerFile.[New](sLayerFile)
        pLayerFile.ReplaceContents(pNewFL)
        pLayerFile.Save()

        If Not pCursor Is Nothing Then
            ' Releases the cursor's COM object now rather than at garbage collection, so it no
            ' longer holds the shapefile when g deletes it.
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        End If

    End Sub

    ''' <summary>
    ''' Deletes a shapefile together with its side files. For example, C:\Temp\Plan1437.shp also
    ''' removes Plan1437.dbf, .shx, .prj, .ain, .aih, .sbn and .sbx. Side files are only checked
    ''' when the main file exists. Replace is case-sensitive, so for a name without a lowercase
    ''' .shp, only that single file is deleted.
    ''' </summary>
    Private Sub FileCleanUp(ByVal filename As String)
        'DESCRIPTION: This Sub allows you to pass the name and path of a shapefile with all of its components for continual reuse.

        If File.Exists(filename) Then
            File.Delete(filename)

            Dim sSideFile As String
            sSideFile = Replace(filename, ".shp", ".dbf")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If

            sSideFile = Replace(filename, ".shp", ".shx")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If

            sSideFile = Replace(filename, ".shp", ".prj")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If


            sSideFile = Replace(filename, ".shp", ".ain")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If

            sSideFile = Replace(filename, ".shp", ".aih")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If

            sSideFile = Replace(filename, ".shp", ".sbn")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If

            sSideFile = Replace(filename, ".shp", ".sbx")
            If File.Exists(sSideFile) Then
                File.Delete(sSideFile)
            End If
        End If
    End Sub

    Private Function GetLocation() As String

        Dim strGetLocation As String = Nothing

        ' Returns Nothing when TEMP is not set. Path.Combine in g then throws, and the error
        ' message box is shown.
        strGetLocation = Environment.GetEnvironmentVariable("TEMP")

        Return strGetLocation

    End Function


End Class
