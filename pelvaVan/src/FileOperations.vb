' Loads and saves a districting plan through the extension's Plan and PlanWorkspace objects.
' ReadXML calls LoadPlanXML, while SaveEdits and WriteMXL both pass through the private WriteXML,
' which calls SavePlanXML. SaveAs works at the file level instead, copying the plan's map
' document, image and XML from one folder to another. Errors in the read and write paths are
' caught and shown in a message box rather than raised to the caller.
Imports esriDistGenPlan
Imports System.Xml
Imports elneVo

<System.Runtime.InteropServices.ProgId("FileOperations_NET.FileOperations")> _
Public Class FileOperations
    Implements IFileOperations

    Private Const c_sModuleFileName As String = _
        "C:\Prjs\AIDistricting\Source\DistrictingExtension\FileOperations.cls"

    Private Sub IFileOperations_ExportOV2JPEG(ByRef pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByRef pMap As ESRI.ArcGIS.Carto.IMap) Implements IFileOperations.ExportOV2JPEG

    End Sub

    ''' <summary>
    ''' Returns whatever LoadPlanXML reports; on an error the handler shows a message and the
    ''' function ends with its default result of False.
    ''' </summary>
    Private Function IFileOperations_ReadXML(ByRef pDxExtension As IDxExtension, ByVal sPath As String) As Boolean Implements IFileOperations.ReadXML
        On Error GoTo ErrHandler

        Dim pPlan As IPlan

        Dim pPlanWorkspace As PlanWorkspace

        pPlan = pDxExtension.Plan
        pPlanWorkspace = pDxExtension.PlanWorkspace


        IFileOperations_ReadXML = pPlanWorkspace.LoadPlanXML(pPlan)

        Exit Function
ErrHandler:
        MsgBox("Error in IFileOperations_ReadXML. " & _
            "Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Read XML")

        ' Releases the COM references after a failure; the normal path exits before this point.
        pPlanWorkspace = Nothing
        pPlan = Nothing
    End Function

    Private Sub IFileOperations_RestoreRegistry() Implements IFileOperations.RestoreRegistry

    End Sub

    Private Sub IFileOperations_Save(ByRef pDxExtension As IDxExtension, ByVal sPath As String) Implements IFileOperations.Save

    End Sub

    ''' <summary>
    ''' The map document is renamed but the image and XML keep their names: with folders A and B and
    ''' sNewFilename "North.mxd", the result is B\North.mxd, B\Plan.jpg and B\Plan.xml. There is no
    ''' error handler, so a missing file raises to the caller, and any copies already made stay in
    ''' place.
    ''' </summary>
    Private Sub IFileOperations_SaveAs(ByVal sOldPath As String, ByVal sNewPath As String, ByVal sNewFilename As String) Implements IFileOperations.SaveAs
        FileCopy(sOldPath & "\Plan.mxd", sNewPath & "\" & sNewFilename)
        FileCopy(sOldPath & "\Plan.jpg", sNewPath & "\Plan.jpg")
        FileCopy(sOldPath & "\Plan.xml", sNewPath & "\Plan.xml")

    End Sub

    Private Sub IFileOperations_SaveEdits(ByRef pDxExtension As IDxExtension) Implements IFileOperations.SaveEdits
        WriteXML(pDxExtension)
    End Sub

    Private Sub IFileOperations_SetRegistry() Implements IFileOperations.SetRegistry

    End Sub

    Private Sub IFileOperations_WriteMXL(ByRef pDxExtension As IDxExtension) Implements IFileOperations.WriteMXL
        WriteXML(pDxExtension)
    End Sub

    ''' <summary>
    ''' SaveEdits and WriteMXL both use this. An error shows a message to the user; a failed save
    ''' has already shown its own.
    ''' </summary>
    Private Sub WriteXML(ByRef pDxExtension As IDxExtension)
        On Error GoTo ErrHandler

        Dim pPlan As IPlan
        Dim pPlanWorkspace As PlanWorkspace

        pPlan = pDxExtension.Plan
        pPlanWorkspace = pDxExtension.PlanWorkspace


        Dim bSaved As Boolean
        ' The workspace writes the plan's XML; any exception goes to the handler below.
        bSaved = pPlanWorkspace.SavePlanXML(pPlan)

        Exit Sub
ErrHandler:
        MsgBox("Error in WriteXML. " & _
            "Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Write XML")

        ' Releases the COM references after a failure so the error path does not keep the plan
        ' alive.
        pPlanWorkspace = Nothing
        pPlan = Nothing
    End Sub


End Class
