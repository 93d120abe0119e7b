' Supports making a plan version from a stored copy. It replaces one plan table's rows with
' another's, reloads plan properties from the copy's XML file under the plan home folder, and
' restores a plan folder from the zip held in plan_data. The functions are independent, and the
' caller chooses their order.
Imports System.IO
Imports esriDistGenPlan


Module DxCreatePlanVersion
    ''' <summary>
    ''' Empties the target table and then refills it with select *, so both tables need the same
    ''' column count and order.
    ''' </summary>
    Public Function CopyPlanRecords(ByRef FromPlanTable As String, ByRef ToPlanTable As String) As Boolean
        InitMain.g_conDxData.Connect()

        Dim sql As String

        sql = "delete from " & ToPlanTable
        InitMain.g_conDxData.Execute(sql)

        '   copy plan records
        sql = "insert into " & ToPlanTable & " select * from " & FromPlanTable
        InitMain.g_conDxData.Execute(sql)
        Return True

    End Function
    Public Function LoadPlanCopyXML(ByRef PlanObject As IPlanProperties, ByRef PlanFolder As String) As Boolean
        Dim retval As Boolean = False
        Dim PlanCopyFile As String

        ' The XML is looked up as <PlanHome>\<PlanName>.xml.
        PlanCopyFile = InitMain.g_PlanHome & "\" & PlanObject.PlanName & ".xml"

        If Not File.Exists(PlanCopyFile) Then
            MsgBox("Error: Plan copy " & PlanCopyFile & " does not exist")
            Return retval
        End If

        If Not ReadXMLPlan.ReadPlanXML(PlanObject, PlanCopyFile) Then
            Return retval
        End If

        retval = True
        Return retval

    End Function
    Public Function DeletePlanCopy(ByRef plan_copy_folder As String) As Boolean
        Dim retval As Boolean

        If Directory.Exists(plan_copy_folder) Then
        End If

        Return retval

    End Function
    ''' <summary>
    ''' Recreates plan_folder empty, pulls the PLAN_ZIP blob of the PLAN_DATA row with this ID into
    ''' a zip file under the plan home, unzips it into the folder, then deletes the zip.
    ''' </summary>
    Public Function GetPlanCopy(ByRef plan_id As Integer, ByRef plan_folder As String) As Boolean
        Dim retval As Boolean = False
        Dim zipFile As String
        Dim blobUtil As New DxBlobUtil_ado
        Dim zipUtil As New DxZipUtil

        plan_folder = plan_folder
        zipFile = InitMain.g_PlanHome & "xx" & plan_id & ".zip"

        '   delete previous folder if it exists
        If System.IO.Directory.Exists(plan_folder) Then
            ' The delete is recursive, so everything in the folder is gone before retrieval is
            ' attempted.
            System.IO.Directory.Delete(plan_folder, True)
        End If

        '   create top folder if it doesn't exist yet
        Directory.CreateDirectory(plan_folder)

        blobUtil.ServerConnectString = InitMain.g_DxAdmin.GetDxBlobConnectString
        blobUtil.BlobField = "PLAN_ZIP"
        blobUtil.BlobTable = "PLAN_DATA"

        '   get plan zip file from blob
        If Not blobUtil.Retrieve(zipFile, "PLAN_ID=" & plan_id) Then
            MsgBox("Error copying plan " & plan_folder & " from plan database", MsgBoxStyle.Critical, "esriDistDBM - DxCreatePlanVersion")
            Return retval
        End If

        '   unzip into plan_folder directory
        If Not zipUtil.DxUnZip(plan_folder & "\", zipFile) Then
            MsgBox("Error unzipping plan " & zipFile, MsgBoxStyle.Critical, "esriDistDBM - DxCreatePlanVersion")
            File.Delete(zipFile)
            Return retval
        End If

        '   delete zip file in top folder
        File.Delete(zipFile)

        retval = True
        Return retval

    End Function


End Module
