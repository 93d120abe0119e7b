' Manages districting plans: it looks up plan names in the plan database and moves plan folders
' between the local plan home and a database blob column as zip files. It also launches ArcMap on
' a plan document and appends timestamped Action entries to a plan's XML history. RetrievePlan and
' StorePlan share one progress dialog, which InitStatusBar builds and CloseStatusBar tears down,
' so these two calls must bracket the steps. RecordPlanAction loads a history document into the
' shared oDom field. CreateActionNode and PurgeActionNodes then work on that field and on
' oNodeList, so they depend on RecordPlanAction having set both. Database work goes through the
' shared g_conDxData connection, which is opened and closed around each statement.
Option Explicit On
Imports esriDistGenPlan
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports System.Xml

<System.Runtime.InteropServices.ProgId("PlanManager_NET.PlanManager")> Public Class PlanManager

    'hold a global reference to XmlTreeView
    Private mvarXmlTreeView As String
    ''' <summary>
    ''' Progress dialog objects exist only between InitStatusBar and CloseStatusBar and are Nothing
    ''' at any other time.
    ''' </summary>
    Private m_pProgfact As IProgressDialogFactory
    Private m_pProgDialog As IProgressDialog2
    Private m_pStepProg As IStepProgressor
    Private m_pTrackCancel As ITrackCancel

    ''' <summary>
    ''' Scratch result table shared by DisplayPlanInfo and GetPlanName, reset to Nothing after each
    ''' query.
    ''' </summary>
    Private dt As System.Data.DataTable

    'History Natives
    Private m_TimeStamp As String
    ''' <summary>
    ''' m_ActionEnum and m_OptionalText are set by RecordPlanAction and read by CreateActionNode,
    ''' which fills m_ActionText and m_TimeStamp from them.
    ''' </summary>
    Private m_ActionText As String
    Private m_FullName As String
    Private m_OptionalText As String
    Private m_ActionEnum As dxPlanAction

    'Plan Manager Native Variables
    Private oDom As System.Xml.XmlDocument
    ''' <summary>
    ''' Hold the history document during one RecordPlanAction call; oNodeList is only set on the
    ''' file-based path, and both are cleared at the end of a successful call.
    ''' </summary>
    Private oNodeList As XmlNodeList

    Private Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DatabaseManager\dbmdist\PlanManager.cls"

    ''' <summary>
    ''' Returns whatever ReadXMLPlan.ReadPlanXmlById reports after filling PlanObject for the given
    ''' id.
    ''' </summary>
    Public Function PopulateTableInfoForPlan(ByRef PlanObject As IPlanProperties, ByRef PlanId As Integer) As Boolean

        PopulateTableInfoForPlan = ReadXMLPlan.ReadPlanXmlById(PlanObject, PlanId)

    End Function

    Public Function GetPlanHref(ByRef plan_id As Integer) As String

        Dim sPlanHome, sPlanName As String
        sPlanName = GetPlanName(plan_id)

        sPlanHome = System.IO.Path.Combine(g_PlanHome, sPlanName)

        'construct the default server based plan url for offline browsing (in the Log folder)
        GetPlanHref = g_DxIntranet & "?pid=" & plan_id

        If System.IO.Directory.Exists(sPlanHome) Then
            GetPlanHref = g_PlanHome & "/" & sPlanName & "/plan.xml"
            ' The drive colon becomes a pipe, giving the file URL drive form used by the final
            ' prefix.
            GetPlanHref = Replace(GetPlanHref, ":", "|")
            GetPlanHref = Replace(GetPlanHref, "\", "/")
            GetPlanHref = "file:///" & GetPlanHref
        End If


    End Function

    ''' <summary>
    ''' Reports True no matter what DeletePlanById did, passing False as its second argument.
    ''' </summary>
    Public Function DeletePlan(ByRef plan_id As Integer) As Boolean

        DxDeletePlan.DeletePlanById(plan_id, False)
        DeletePlan = True

    End Function

    ''' <summary>
    ''' A fresh exporter is created per call and its WriteExportFile result is returned unchanged.
    ''' </summary>
    Public Function ExportPlanGen(ByVal sPlanWS As String, ByVal plan_id As Integer) As Boolean
        Dim dxExp As New dxExportGen
        ExportPlanGen = dxExp.WriteExportFile(sPlanWS, plan_id)
    End Function
    ''' <summary>
    ''' Looks up the plan's id, name and owner and shows them in a non-modal form; an id with no row
    ''' gets a message box instead.
    ''' </summary>
    Public Sub DisplayPlanInfo(ByRef PlanId As Integer)

        Dim sSQL As String
        sSQL = "select plan_id, plan_name, full_name from plan_user_info where plan_id = " & PlanId

        g_conDxData.Connect()
        dt = g_conDxData.ExecuteSql(sSQL)

        Dim pfrmPlanInfo As New frmPlanInfo

        ' Only the first returned row is used; the form receives copies of the text, so the table
        ' can be released right after.
        If dt.Rows.Count() <> 0 Then
            pfrmPlanInfo.tbPlanId.Text = dt.Rows(0).Item("plan_id")
            pfrmPlanInfo.tbPlanName.Text = dt.Rows(0).Item("plan_name")
            pfrmPlanInfo.tbUserName.Text = dt.Rows(0).Item("full_name")
            pfrmPlanInfo.Show()
        Else
            MsgBox("Not a valid PlanId: " & PlanId, MsgBoxStyle.OkOnly, "Plan Manager - DisplayPlanInfo")
        End If

        dt = Nothing
        g_conDxData.Disconnect()

    End Sub

    ''' <summary>
    ''' Rebuilds the cached tree string every time, unlike the XmlTreeView getter, which only builds
    ''' it when the cache is empty.
    ''' </summary>
    Public Sub RefreshTreeView()

        Call LoadXmlTreeView()

    End Sub

    ''' <summary>
    ''' Builds plan home\PlanName\plan.mxd, launches ArcMap on it and logs an open action.
    ''' GetArcMapPath signals failure with the text ERROR, compared here case-insensitively (compare
    ''' mode 1).
    ''' </summary>
    Public Function OpenPlan(ByRef PlanName As String) As Boolean

        Dim sMxd As String
        Dim sArcMapExec As String

        sArcMapExec = GetArcMapPath()

        If StrComp(sArcMapExec, "ERROR", 1) = 0 Then
            OpenPlan = False
            Exit Function
        End If

        sMxd = System.IO.Path.Combine(g_PlanHome, PlanName)
        sMxd = System.IO.Path.Combine(sMxd, "plan.mxd")

        If System.IO.File.Exists(sMxd) Then

            Dim x As Double
            ' Chr(34) quotes the document path so a path with spaces reaches ArcMap as one
            ' argument; Shell starts the process without waiting for it.
            x = Shell(sArcMapExec & " " & Chr(34) & sMxd & Chr(34), AppWinStyle.NormalFocus)

            MsgBox("planmanager Open Plan")

            ' Open history goes through WriteXmlPlanHistory rather than this class's
            ' RecordPlanAction.
            WriteXmlPlanHistory.LogPlanAction(WriteXmlPlanHistory.dxPlanHistory.dxActionOpenPlan, PlanName, "")


            MsgBox("plan manager open plan")

            OpenPlan = True
        Else
            MsgBox("Error: Plan " & sMxd & " does not exist")
            OpenPlan = False
        End If

    End Function

    ''' <summary>
    ''' Same launch as OpenPlan but takes a full document path and traces each step through
    ''' Write2Log. Any runtime error jumps to the handler, which shows the error and leaves the
    ''' result at its default False.
    ''' </summary>
    Public Function OpenPlanGen(ByRef sPlanPath As String) As Boolean

        On Error GoTo ErrorHandler


        Dim sArcMapExec As String

        Dim sMsg As String
        sMsg = "PlanManager - OpenPlanGen: Start"
        Write2Log(sMsg)

        sArcMapExec = GetArcMapPath()
        sMsg = "PlanManager - OpenPlanGen: ArcMapExec: " & sArcMapExec
        Write2Log(sMsg)

        If StrComp(sArcMapExec, "ERROR", 1) = 0 Then
            OpenPlanGen = False
            sMsg = "PlanManager - OpenPlanGen: Error getting arcmap exe path. exit OpenPlanGen function."
            Write2Log(sMsg)
            Exit Function
        End If

        If System.IO.File.Exists(sPlanPath) Then

            sMsg = "PlanManager - OpenPlanGen: " & sPlanPath & " found so run the shell command to start ArcMap."
            Write2Log(sMsg)

            ' When the running application reference is ArcMap, the document is opened in that
            ' session; otherwise a new ArcMap process is started on it.
            Dim ArcMapObject As Object = CreateObject("esriFramework.AppRef")
            Dim ArcMapApplication As ESRI.ArcGIS.Framework.IApplication = ArcMapObject

            'OpenDocument is not supported in ArcGIS Engine.
            If TypeOf ArcMapApplication Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                ArcMapApplication.OpenDocument(sPlanPath)
            Else
                Dim x As Double
                x = Shell(sArcMapExec & " " & Chr(34) & sPlanPath & Chr(34), AppWinStyle.NormalFocus)
            End If

            sMsg = "PlanManager - OpenPlanGen: Finished running the shell command."
            Write2Log(sMsg)

            OpenPlanGen = True
        Else
            MsgBox("Error: Plan " & sPlanPath & " does not exist")
            OpenPlanGen = False
        End If

        ' Leaves before the handler label so a successful run shows no error box.
        Exit Function
ErrorHandler:
        MsgBox("Error in OpenPlanGen. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Open Plan")

    End Function


    ''' <summary>
    ''' Downloads the plan zip from PLAN_DATA.PLAN_ZIP, unzips it into a fresh plan folder, marks
    ''' the plan status X for the current user, logs the retrieval and deletes the zip. Returns True
    ''' only when download, unzip and status update all succeed. Declining the overwrite prompt
    ''' returns False before any progress dialog is shown.
    ''' </summary>
    Public Function RetrievePlan(ByRef plan_id As Integer) As Boolean

        Dim sRetVal As Boolean
        sRetVal = False

        Dim BlobUtil As New DxBlobUtil_ado
        Dim ZipUtil As New DxZipUtil

        Dim PlanName, sBlobFile, sPlanTemp, sPlanHome As String
        Dim iReturn As Short

        PlanName = GetPlanName(plan_id)
        sPlanHome = System.IO.Path.Combine(g_PlanHome, PlanName)
        ' The zip is written beside the plan folder in the plan home as <plan name>.zip.
        sBlobFile = System.IO.Path.Combine(g_PlanHome, PlanName & ".zip")



        'if plan is already on the workstation, ask to overwrite it
        If System.IO.Directory.Exists(sPlanHome) Then

            iReturn = MsgBox("Plan " & PlanName & " already exists on the client. Overwrite?", MsgBoxStyle.YesNo, "Plan Manager")
            If iReturn = MsgBoxResult.Yes Then
                'need to delete folder
                System.IO.Directory.Delete(sPlanHome, True)

            Else
                Exit Function
            End If

        End If

        ' Recreated empty so the unzip starts from a clean folder.
        System.IO.Directory.CreateDirectory(sPlanHome)

        'initialize progress bar
        Call InitStatusBar()

        ' Three steps match the three Step calls: download, unzip and status update.
        m_pProgDialog.CancelEnabled = False
        m_pStepProg.MaxRange = 3
        m_pStepProg.StepValue = 1

        m_pProgDialog.Description = "Retrieving plan " & PlanName & " from plan database"
        m_pProgDialog.ShowDialog()

        BlobUtil.ServerConnectString = g_DxAdmin.GetDxBlobConnectString
        BlobUtil.BlobField = "PLAN_ZIP"
        BlobUtil.BlobTable = "PLAN_DATA"

        'get zip file
        m_pStepProg.Message = "Getting the zip file from the plan database..."
        m_pStepProg.Step()
        ' The row filter is passed as text, e.g. PLAN_ID=42.
        If BlobUtil.Retrieve(sBlobFile, "PLAN_ID=" & plan_id) = False Then
            MsgBox("Error retrieving plan " & PlanName & " from plan database", vbCritical, "esriDistDBM - PlanManager")
        Else
            'unzip zip file
            m_pStepProg.Message = "Unzipping plan zip file..."
            m_pStepProg.Step()
            ' The trailing backslash marks the destination as a folder.
            If ZipUtil.DxUnZip(sPlanHome & "\", sBlobFile) = False Then
                MsgBox("Error unzipping plan " & sBlobFile, vbCritical, "esriDistDBM - PlanManager")
            Else
                'added 10/17/2007 to correct plan_retrieve operation
                'change plan status in dxdataprod.plan_data to X
                'added username to sql command
                Dim sSQL As String
                m_pStepProg.Message = "Updating plan status..."
                m_pStepProg.Step()
                ' Single quotes in the user name are doubled so the SQL literal stays intact, e.g.
                ' O'Neil becomes O''Neil.
                sSQL = "update plan_data set plan_status='X', username='" & Replace(g_UserName, "'", "''") & "' where plan_id = " & plan_id
                g_conDxData.Connect()
                g_conDxData.Execute(sSQL)
                g_conDxData.Disconnect()

                MsgBox("retrieve plan")

                WriteXmlPlanHistory.LogPlanAction(WriteXmlPlanHistory.dxPlanHistory.dxActionRetrievePlan, PlanName, "")

                'delete zip file we downloaded from the IMS
                System.IO.File.Delete(sBlobFile)

                sRetVal = True
            End If
        End If

        ' Reached after either outcome of the download and unzip checks, so the dialog opened
        ' above is always hidden here.
        Call CloseStatusBar()

        RetrievePlan = sRetVal

    End Function


    ''' <summary>
    ''' Zips the local plan folder, stores the zip in PLAN_DATA.PLAN_ZIP, queues the plan for
    ''' intranet publishing, sets status S and removes the local copy. The store action is logged
    ''' before zipping, so the history entry is written even if a later step fails.
    ''' </summary>
    Public Function StorePlan(ByRef plan_id As Integer) As Boolean

        Dim sRetVal As Boolean
        sRetVal = False

        Dim BlobUtil As New DxBlobUtil_ado
        Dim ZipUtil As New DxZipUtil
        Dim PlanName, sPlanHome, sZipName As String

        PlanName = GetPlanName(plan_id)
        sPlanHome = System.IO.Path.Combine(g_PlanHome, PlanName)
        sZipName = System.IO.Path.Combine(g_PlanHome, PlanName & ".zip")

        If Not System.IO.Directory.Exists(sPlanHome) Then
            MsgBox("Plan " & PlanName & " does not exist on the client")
            Exit Function
        End If

        MsgBox("Store Plan")

        WriteXmlPlanHistory.LogPlanAction(WriteXmlPlanHistory.dxPlanHistory.dxActionStorePlan, PlanName, "")

        Dim sSQL, sActionSQL As String
        Dim iWriteCount As Integer

        'initialize progress bar
        Call InitStatusBar()

        m_pProgDialog.CancelEnabled = False
        m_pStepProg.MaxRange = 4
        m_pStepProg.StepValue = 1

        m_pProgDialog.Description = "Storing plan " & PlanName & " to plan database"
        m_pProgDialog.ShowDialog()

        BlobUtil.ServerConnectString = g_DxAdmin.GetDxBlobConnectString
        BlobUtil.BlobField = "PLAN_ZIP"
        BlobUtil.BlobTable = "PLAN_DATA"

        'zip up plan
        m_pStepProg.Message = "Zipping up plan folder..."
        m_pStepProg.Step()
        ' Argument order here is zip file then folder, the reverse of DxUnZip.
        If ZipUtil.DxZip(sZipName, sPlanHome & "\") = False Then
            MsgBox("Error zipping plan " & PlanName, vbCritical, "esriDistDBM - PlanManager")
        Else
            'store plan
            m_pStepProg.Message = "Storing plan on the server..."
            m_pStepProg.Step()
            If BlobUtil.Store(sZipName, "PLAN_ID=" & plan_id) = False Then
                MsgBox("Error storing " & PlanName, vbCritical, "esriDistDBM - PlanManager")
            Else
                'insert plan_id into publish queue so that the plan can be published to the intranet
                'note: the ims runs a service that scans the publish queue and publishes
                'any plan that is in the queue and removes the plan_id entry from the queue.
                m_pStepProg.Message = "Publishing plan to the Intranet..."
                m_pStepProg.Step()
                ' The insert's row count is the only database result checked; the status update
                ' runs first and its result is not examined.
                sActionSQL = "insert into publish_queue values(" & plan_id & ")"

                'change plan status to S
                sSQL = "update plan_data set plan_status='S', username='" & Replace(g_UserName, "'", "''") & "' where plan_id = " & plan_id

                g_conDxData.Connect()
                g_conDxData.Execute(sSQL)
                iWriteCount = g_conDxData.Execute(sActionSQL)
                g_conDxData.Disconnect()
                ' A count below 1 means the queue insert affected no rows; the user is told, but
                ' the local copy is still removed and True is returned.
                If iWriteCount < 1 Then
                    MsgBox("Error publishing plan to Intranet" & PlanName, MsgBoxStyle.Information, "esriDistDBM - PlanManager")
                End If

                m_pStepProg.Message = "Removing the local copy of the plan..."
                m_pStepProg.Step()
                ' From here on, errors are skipped, so a locked folder or zip that cannot be
                ' deleted does not change the True result.
                On Error Resume Next
                System.IO.Directory.Delete(sPlanHome, True)
                System.IO.File.Delete(sZipName)

                sRetVal = True
            End If
        End If

        Call CloseStatusBar()
        StorePlan = sRetVal


    End Function

    'property used to keep track of this form's TreeView
    Public Property XmlTreeView() As String
        Get
            ' Len of an unset string is 0, so both Nothing and an empty value trigger the lazy
            ' load.
            If Len(mvarXmlTreeView) = 0 Then

                'if variable is not set, load it now
                Call LoadXmlTreeView()
            End If

            'return variable
            XmlTreeView = mvarXmlTreeView

        End Get
        Set(ByVal Value As String)

            'set variable
            mvarXmlTreeView = Value

        End Set
    End Property

    'function added to PlanMgr because blob treeview is working
    'do not care if plan really exists, this is a fast read.
    Public Function GetPlanName(ByRef plan_id As Integer) As String

        ' Returns the text ERROR when no row matches. Callers build paths from the result without
        ' checking, so an unknown id points at a folder named ERROR.
        Dim sSQL As String

        'read plan name from plan db
        g_conDxData.Connect()

        sSQL = "select plan_name from plan_data where plan_id = " & plan_id

        dt = g_conDxData.ExecuteSql(sSQL)

        If dt.Rows.Count() <> 0 Then
            GetPlanName = dt.Rows(0).Item("plan_name")
        Else
            GetPlanName = "ERROR"
        End If
        dt = Nothing

        g_conDxData.Disconnect()


    End Function

    'write the xml plan tree 
    Private Sub LoadXmlTreeView()

        Dim sTreeView As String

        ' The tree is generated from the log home folder, not the plan home.
        sTreeView = WriteXmlTree(g_LogHome)

        mvarXmlTreeView = sTreeView

    End Sub


    'progress bar procedure
    'initialize progress bar
    Private Sub InitStatusBar()

        ' A new factory and cancel tracker are made on each call. The step progressor returned by
        ' Create is the same object as the dialog, which is why it can be assigned to the
        ' IProgressDialog2 field. Callers then set CancelEnabled, MaxRange and StepValue before
        ' ShowDialog.
        m_pProgfact = New ProgressDialogFactory
        m_pTrackCancel = New CancelTracker

        m_pStepProg = m_pProgfact.Create(m_pTrackCancel, 0) 'Cast your variables in VB and then

        m_pProgDialog = m_pStepProg 'assigns it to the new Step Progressor Class

        m_pProgDialog.Animation = esriProgressAnimationTypes.esriProgressSpiral
        m_pProgDialog.Title = "Plan Manager"

    End Sub
    ''' <summary>
    ''' Requires a prior InitStatusBar, since HideDialog is called on the dialog it created.
    ''' </summary>
    Private Sub CloseStatusBar()

        'shutdown progress bar
        m_pProgDialog.HideDialog()

        'clean up
        m_pProgfact = Nothing
        m_pTrackCancel = Nothing
        m_pStepProg = Nothing
        m_pProgDialog = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the temp folder recursively and recreates it empty; with errors skipped, a partially
    ''' failed delete still leads to the create attempt.
    ''' </summary>
    Private Sub ResetTempFolder()

        On Error Resume Next

        'delete the folder if it exists
        If System.IO.Directory.Exists(g_TempFolder) Then
            System.IO.Directory.Delete(g_TempFolder, True)
        End If
        System.IO.Directory.CreateDirectory(g_TempFolder)

    End Sub

    ''' <summary>
    ''' Walks the entries of the plan home and removes any that lacks plan.xml and has a hyphen in
    ''' its name. Directory.Delete without the recursive flag only removes empty folders, and errors
    ''' are skipped.
    ''' </summary>
    Private Sub CleanPlanFolder()

        On Error Resume Next

        Dim sDirectory, sPlanHome, PlanFile As String

        'get list of all the directories
        sDirectory = Dir(g_PlanHome & "\*", FileAttribute.Directory)

        Do While sDirectory <> ""
            If Not sDirectory = "." And Not sDirectory = ".." Then

                'check for existence of plan.xml in each folder
                'if not present delete directory
                sPlanHome = System.IO.Path.Combine(g_PlanHome, sDirectory)
                PlanFile = System.IO.Path.Combine(sPlanHome, "plan.xml")
                If Not System.IO.File.Exists(PlanFile) Then
                    'looks like only the ESRI installation does not have a plan.xml file
                    'so look for - in the name
                    If InStr(sDirectory, "-") > 0 Then System.IO.Directory.Delete(sPlanHome)
                End If

            End If

            'get next plan directory..priming read
            sDirectory = Dir()
        Loop

    End Sub

    Private Sub Class_Initialize_Renamed()

    End Sub
    ''' <summary>
    ''' Construction only runs the empty initializer; all fields start unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        dt = Nothing
    End Sub

    ''' <summary>
    ''' Each value maps to the action text written by CreateActionNode.
    ''' </summary>
    Public Enum dxPlanAction
        dxHistoryCreatePlan = 1
        dxHistoryOpenPlan = 2
        dxHistoryRetrievePlan = 3
        dxHistoryStorePlan = 4
        dxHistoryModifyPlan = 5
        dxHistoryCreateNewVersion = 6
        dxHistoryArchivePlan = 7
    End Enum

    ''' <summary>
    ''' plan_ref is either an IPlanProperties object, whose History string is updated in memory, or
    ''' a plan name string, whose XML file is updated on disk. Returns False with a message when the
    ''' history cannot be loaded.
    ''' </summary>
    Public Function RecordPlanAction(ByRef dxAction As dxPlanAction, ByRef plan_ref As Object, Optional ByRef optional_text As String = "") As Boolean

        Try
            Dim sXmlFile, sPlanName As String
            Dim bVarType As Boolean
            Dim PlanObject As IPlanProperties

            RecordPlanAction = False

            m_ActionEnum = dxAction
            m_OptionalText = optional_text

            'determine input type
            bVarType = IsReference(plan_ref) AndAlso Not TypeOf plan_ref Is String

            'instantiate an xml document object
            oDom = New XmlDocument

            ' switch logic depending on type
            If bVarType = True Then 'this is an object
                PlanObject = plan_ref

                ' An empty history becomes <History/> so LoadXml has a root element to append to.
                If Len(PlanObject.History) = 0 Then
                    PlanObject.History = "<History/>"
                End If

                'load dom
                Try
                    oDom.LoadXml(PlanObject.History)
                Catch ex As Exception
                    MsgBox("Error: Unable to load history node from Plan Object", MsgBoxStyle.Information, _
                        "esriDistDBM - Plan Manager : RecordPlanAction ")
                    Exit Function

                End Try

                'create action node
                Call CreateActionNode()

                'write history object back to plan history field
                PlanObject.History = oDom.OuterXml

            ElseIf IsNumeric(plan_ref) Then
            Else 'this is a string
                sPlanName = plan_ref

                ' For an archive action the string is already the file path; otherwise the path is
                ' built from the plan name.
                If dxAction = dxPlanAction.dxHistoryArchivePlan Then
                    sXmlFile = sPlanName
                Else
                    sXmlFile = GetXmlPath(sPlanName)
                End If

                'load dom
                Try
                    oDom.Load(sXmlFile)
                Catch ex As Exception
                    MsgBox("Error: Unable to load xml file " & sXmlFile, MsgBoxStyle.Information, _
                        "esriDistDBM - Plan Manager:RecordPlanAction")
                    Exit Function
                End Try

                'get history node
                oNodeList = oDom.DocumentElement.GetElementsByTagName("History")
                If oNodeList Is Nothing Then
                    MsgBox("Error: Unable to open history node in " & sXmlFile, MsgBoxStyle.Information, _
                        "esriDistDBM - PlanManager: RecordPlanAction")
                    Exit Function
                End If

                'create action node
                Call CreateActionNode()

                'purge any empty actions from history node
                Call PurgeActionNodes()

                'save document
                oDom.Save(sXmlFile)

            End If

            'set properties to nothing
            oDom = Nothing
            oNodeList = Nothing

            RecordPlanAction = True

        Catch ex As Exception
            MsgBox("Error in RecordPlanAction. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Record Plan Action")

        End Try

    End Function

    ''' <summary>
    ''' Removes attribute-less children of the first History element. The index only advances when a
    ''' node is kept, because removal shifts later nodes down in the live list. Example: with
    ''' children [A with 0 attributes, B with 3], i=0 removes A, B moves to index 0 and is kept, i
    ''' becomes 1 and the loop ends.
    ''' </summary>
    Private Sub PurgeActionNodes()

        Dim i As Integer
        Dim pActionNode, pHistoryNode As XmlNode
        Dim pActionNodeList As XmlNodeList

        'get history node
        pHistoryNode = oNodeList.Item(0)

        'get list of all actions
        pActionNodeList = pHistoryNode.ChildNodes

        'loop through and delete all actions that have no attributes
        Do While (i < pActionNodeList.Count)
            pActionNode = pActionNodeList.Item(i)

            If Not pActionNode Is Nothing Then
                If pActionNode.Attributes.Count = 0 Then
                    pHistoryNode.RemoveChild(pActionNode)
                Else
                    i = i + 1
                End If
            Else
                i = i + 1
            End If
        Loop

    End Sub

    Private Sub CreateActionNode()

        On Error GoTo ErrorHandler

        Select Case m_ActionEnum
            Case dxPlanAction.dxHistoryCreatePlan
                m_ActionText = "Created Plan"
            Case dxPlanAction.dxHistoryOpenPlan
                m_ActionText = "Opened Plan"
            Case dxPlanAction.dxHistoryRetrievePlan
                m_ActionText = "Retrieved Plan"
            Case dxPlanAction.dxHistoryStorePlan
                m_ActionText = "Stored Plan"
            Case dxPlanAction.dxHistoryModifyPlan
                m_ActionText = "Modified Plan"
            Case dxPlanAction.dxHistoryCreateNewVersion
                m_ActionText = "Created new version"
            Case dxPlanAction.dxHistoryArchivePlan
                m_ActionText = "Plan Archived"
        End Select

        ' VB6 named formats ddddd and ttttt give the system short date and time.
        m_TimeStamp = Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Now, "ddddd ttttt")
        m_FullName = "Sample Planner"

        Dim sActionDesc As String
        ' Example: Created new version with optional text v2 becomes "Created new version v2".
        If m_OptionalText = "" Then 'optional text is empty
            sActionDesc = m_ActionText
        Else 'optional text is present
            sActionDesc = m_ActionText & " " & m_OptionalText
        End If

        'build attribute array
        Dim pColAttributes As New ArrayList
        Dim pColTemp As New ArrayList

        'record temporal attributes
        pColTemp.Add("time_stamp")
        pColTemp.Add(m_TimeStamp)
        pColAttributes.Add(pColTemp)

        pColTemp = New ArrayList
        pColTemp.Add("user")
        ' The user attribute comes from g_sUserName, a different global from the g_UserName
        ' written to the database.
        pColTemp.Add(g_sUserName)
        pColAttributes.Add(pColTemp)

        pColTemp = New ArrayList
        pColTemp.Add("desc")
        pColTemp.Add(sActionDesc)
        pColAttributes.Add(pColTemp)

        'add new child node to the history node
        AppendXMLChildToRoot(oDom, "Action", pColAttributes)

        pColAttributes = Nothing
        pColTemp = Nothing

        Exit Sub
ErrorHandler:
        MsgBox("Error in CreateActionNode. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Create Action Node")

    End Sub

    ''' <summary>
    ''' Returns the plan home\name.xml path even when the file is missing; the caller's load then
    ''' fails and RecordPlanAction returns False.
    ''' </summary>
    Private Function GetXmlPath(ByRef PlanName As String) As String

        Dim sFile As String = g_PlanHome & "\" & PlanName & ".xml"

        If Not System.IO.File.Exists(sFile) Then
            MsgBox("Error: Unable to locate " & sFile, MsgBoxStyle.Information, "esriDistDBM - WriteXmlPlanHistory")
        End If

        GetXmlPath = sFile

    End Function

    ''' <summary>
    ''' Creates the element, appends one attribute per name and value pair in list order, and adds
    ''' it as the last child of the document element.
    ''' </summary>
    Private Sub AppendXMLChildToRoot(ByRef pXMLDOM As XmlDocument, sNewElementName As String, ByRef pColAttribues As ArrayList)

        Dim pNode As XmlNode
        pNode = pXMLDOM.DocumentElement

        Dim pChildNode As XmlNode
        pChildNode = pXMLDOM.CreateElement(sNewElementName)

        Dim i As Integer
        Dim pColTemp As ArrayList
        For i = 0 To pColAttribues.Count - 1

            pColTemp = pColAttribues(i)

            Dim pAttribute As XmlAttribute
            pAttribute = pXMLDOM.CreateAttribute(pColTemp.Item(0))
            pAttribute.Value = pColTemp.Item(1)
            pChildNode.Attributes.Append(pAttribute)

        Next i

        pNode.AppendChild(pChildNode)

        pNode = Nothing
        pChildNode = Nothing
        pColTemp = Nothing

    End Sub

End Class
