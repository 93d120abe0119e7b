' Manages plan workspaces for a districting application. It creates a plan's database record and
' folder from a template, makes a new version of an existing plan, loads and saves plan XML,
' builds report SQL and rebuilds three per-plan statistics queries. Most work goes through shared
' globals such as g_DxSql, g_conDxData, g_conDxUser, g_PlanHome and g_Templates. Setting
' ActivePlan wires the admin object, connection strings and g_DxSql to one plan, so it comes
' before the database work. The constructor copies folder locations from globals, so those must be
' set before an instance is made.
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


''' <summary>
''' Exposed to COM under the given ProgId, so COM clients create it through that name and get the
''' parameterless constructor.
''' </summary>
<ProgId("PlanWorkspace_NET.PlanWorkspace")> Public Class PlanWorkspace
    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\PlanWorkspace.cls"

    ''' <summary>
    ''' Folder of the plan workspace most recently created by Create, or whatever was assigned
    ''' through PathName.
    ''' </summary>
    Private m_pPathName As String
    ''' <summary>
    ''' Template root copied from g_Templates at construction; Create looks for a "PlanWorkspace"
    ''' subfolder beneath it.
    ''' </summary>
    Private m_pTemplates As String
    ''' <summary>
    ''' Root under which each plan gets a folder named after the plan; copied from g_PlanHome at
    ''' construction.
    ''' </summary>
    Private m_pPlanHome As String
    Private m_pActivePlan As esriDistGenPlan.IPlanProperties

    ''' <summary>
    ''' Selects which SQL builder GetReportSql uses; the numeric values 1 and 2 are part of the
    ''' public COM contract.
    ''' </summary>
    Public Enum dxReportType As Integer
        dxUnassignedUnitsReport = 1
        dxDistrictGeographyReport = 2
    End Enum

    Public Delegate Sub OnTabChangeEventHandler(ByRef TabName As String)
    Public Event OnTabChange As OnTabChangeEventHandler
    Public Delegate Sub OnContentChangeEventHandler()
    Public Event OnContentChange As OnContentChangeEventHandler

    ''' <summary>
    ''' Delegates to g_DxSql for the chosen report. Any value outside the enum returns an empty
    ''' string, so callers should check for "" before running the result.
    ''' </summary>
    Public Function GetReportSql(ByRef VarSetsXmlString As String, ByRef dxReport As dxReportType) As String
        Dim sSql As String = ""
        Select Case dxReport
            Case dxReportType.dxUnassignedUnitsReport
                sSql = g_DxSql.GetUnassignedUnitsReportSql(VarSetsXmlString)
            Case dxReportType.dxDistrictGeographyReport
                sSql = g_DxSql.GetDistrictGeographyReportSql(VarSetsXmlString)
        End Select
        Return sSql
    End Function

    ''' <summary>
    ''' Errors raised inside UpdateStatsQueries are reported there and do not reach this Catch, so
    ''' the Catch only sees failures thrown before or around that call.
    ''' </summary>
    Public Function UpdateDxStatsView(ByRef pPlanProps As esriDistGenPlan.IPlanProperties) As Boolean
        Try
            UpdateDxStatsView = False
            UpdateStatsQueries(pPlanProps)
            UpdateDxStatsView = True
        Catch ex As Exception
            MsgBox("Error in UpdateDxStatsView. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Update Statistics")
            Return False
        End Try
    End Function

    Public Function SavePlanXML(ByRef PlanObject As esriDistGenPlan.IPlanProperties) As Boolean
        On Error GoTo ErrorHandler
        ' The Boolean comes straight from WritePlanXML; on a raised error the message is shown and
        ' the function returns the default False.
        SavePlanXML = WritePlanXML(PlanObject)
        Exit Function
ErrorHandler:
        MsgBox("Error in SavePlanXML. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Save XML")
    End Function

    Public Function LoadPlanXML(ByRef PlanObject As esriDistGenPlan.IPlanProperties) As Boolean
        On Error GoTo ErrorHandler
        LoadPlanXML = False
        Dim pApplication As ESRI.ArcGIS.Framework.IApplication

        Dim pTemplates As ESRI.ArcGIS.Framework.ITemplates
        Dim pFullFile As String

        Dim sPath As String = PlanObject.PlanWorkspacePath
        Dim sPlanName As String = PlanObject.PlanName

        Dim sFile As String

        ' An empty workspace path means the plan lives in the open ArcMap document. Its XML is
        ' looked for beside the last entry in the application's templates list.
        If Len(sPath) = 0 Then
            Dim pObj As Object = CreateObject("esriFramework.AppRef")

            pApplication = pObj
            pTemplates = pApplication.Templates
            ' Index Count - 1 takes the last template, which is taken to be the current document.
            pFullFile = pTemplates(pTemplates.Count - 1)

            ' For example "Plan.mxd" becomes "Plan.xml". If no ".mxd" text was replaced, the name
            ' is unchanged and the function returns False rather than reading the document itself.
            sFile = Replace(pFullFile, ".mxd", ".xml")
            If (pFullFile = sFile) Then Exit Function
        Else
            Dim sDxmFolder As String
            sDxmFolder = GetDXMFolder(sPath)
            sFile = sDxmFolder & "\" & sPlanName & ".xml"
        End If

        ' A missing XML file is not an error here: the function quietly returns False without a
        ' message.
        Dim bFile As Boolean = System.IO.File.Exists(sFile)

        If bFile = False Then
            LoadPlanXML = False
            GoTo Cleanup
        End If

        Dim iRes As Boolean = ReadPlanXML(PlanObject, sFile)
        If iRes Then
            Return True
        Else
            MsgBox("Error Reading Plan XML.")
            GoTo Cleanup
        End If
' Control reaches this label only through an error, since each normal path either returns or jumps
' to Cleanup.
ErrorHandler:
        MsgBox("Error in LoadPlanXML. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Load XML")
Cleanup:
        pApplication = Nothing
        pTemplates = Nothing
    End Function


    ''' <summary>
    ''' Order matters: the DxPlan record is written first through g_conDxData, and only then is the
    ''' plan folder copied from the template. A plain Exit Function returns the default False.
    ''' </summary>
    Public Function Create(ByRef PlanObject As esriDistGenPlan.IPlanProperties) As Boolean
        Dim bOK As Boolean
        Dim pPlan As esriDistGenPlan.IPlanProperties

        pPlan = PlanObject

        '****************************************************************************************************************
        'Create the DxPlan table record with Planoptions setting.
        '****************************************************************************************************************
        g_DxSql.PlanProperties = pPlan
        g_conDxData.Connect()

        bOK = CreateDxPlan(pPlan, g_conDxData)
        g_conDxData.Disconnect()
        If Not bOK Then
            Return False
        End If

        Dim sPlanName As String = pPlan.PlanName
        Dim sPlanWSTemplatePath As String

        sPlanWSTemplatePath = System.IO.Path.Combine(m_pTemplates, "PlanWorkspace")

        Dim sPlanWSPath As String
        sPlanWSPath = System.IO.Path.Combine(m_pPlanHome, sPlanName)
        ' An existing folder of the same name stops creation so an earlier plan's files are never
        ' overwritten.
        If System.IO.Directory.Exists(sPlanWSPath) Then
            MsgBox("Error: Plan " & sPlanWSPath & " already exists")
            Exit Function
        End If

        CopyFolder(sPlanWSTemplatePath, sPlanWSPath)
        m_pPathName = sPlanWSPath

        ' Empty history and plain-text comments are wrapped in XML root elements so later code can
        ' treat both as XML.
        If pPlan.History = "" Then pPlan.History = "<History> </History>"

        LogPlanAction(dxPlanHistory.dxActionCreatePlan, pPlan, pPlan.PlanName)

        ' Comments that already contain "<Comments>" are left as they are, so calling Create twice
        ' does not double-wrap them.
        If InStr(pPlan.Comments, "<Comments>") = 0 Then
            pPlan.Comments = "<Comments> <Comment>" & pPlan.Comments & "</Comment> </Comments>"
        End If

        pPlan = Nothing

        Create = True

    End Function
    ''' <summary>
    ''' Recursively copies every file and subfolder. File.Copy is called without overwrite, so an
    ''' existing file of the same name in dest throws. A top-level source with no files and no
    ''' subfolders leaves dest uncreated, while empty subfolders are still created before recursing.
    ''' </summary>
    Sub CopyFolder(ByVal source As String, ByVal dest As String)
        Dim aryFiles() As String = System.IO.Directory.GetFiles(source)
        Dim lCtr As Long
        For lCtr = 0 To aryFiles.Length - 1
            If Not System.IO.Directory.Exists(dest) Then
                System.IO.Directory.CreateDirectory(dest)
            End If
            System.IO.File.Copy(aryFiles(lCtr), System.IO.Path.Combine(dest, System.IO.Path.GetFileName(aryFiles(lCtr))))
        Next lCtr
        Dim aryFolders() As String = System.IO.Directory.GetDirectories(source)
        For lCtr = 0 To aryFolders.Length - 1
            Dim fldr As String = aryFolders(lCtr)
            Dim dfldr As String = System.IO.Path.Combine(dest, System.IO.Path.GetFileName(fldr))
            If Not System.IO.Directory.Exists(dfldr) Then
                System.IO.Directory.CreateDirectory(dfldr)
            End If
            CopyFolder(fldr, dfldr)
        Next lCtr
    End Sub
    ''' <summary>
    ''' Builds a new plan from plan FromPlanId. It loads the source plan's XML into ToPlanObject,
    ''' restores the caller's series and description, and creates the new workspace. It then copies
    ''' the geography feature class, the plan records and the plan image across.
    ''' </summary>
    Public Function CreateNewVersion(ByRef FromPlanId As Integer, ByRef ToPlanObject As esriDistGenPlan.IPlanProperties) As Boolean

        Dim PlanObject As esriDistGenPlan.IPlanProperties = ToPlanObject
        Dim clsPlanMgr As PlanManager
        Dim sScorePath As String
        Dim sLoadFile As String
        Dim sSaveFile As String
        clsPlanMgr = New PlanManager
        ' Series and description are saved first because LoadPlanCopyXML overwrites the object
        ' with the source plan's settings.
        Dim nPlanSerie As Short = PlanObject.PlanSeries
        Dim sDescription As String = PlanObject.PlanDescription
        Dim sPlanName As String = clsPlanMgr.GetPlanName(FromPlanId)
        sScorePath = System.IO.Path.Combine(g_PlanHome, sPlanName)
        Dim bScorePathExists As Boolean
        ' The flag is True only when a temporary copy is made. If the source plan's folder exists
        ' under g_PlanHome it is read in place; otherwise a copy is fetched into the temp folder,
        ' e.g. plan "P1" goes to "P1_SCP" there.
        If System.IO.Directory.Exists(sScorePath) Then
            bScorePathExists = False
        Else
            bScorePathExists = True
            sScorePath = System.IO.Path.Combine(g_TempFolder, sPlanName)
            sScorePath = sScorePath & "_SCP"
            Dim bRes As Boolean = GetPlanCopy(FromPlanId, sScorePath)
            If Not bRes Then
                Exit Function
            End If
        End If

        Dim bRes2 As Boolean = LoadPlanCopyXML(PlanObject, sScorePath)
        If bRes2 = False Then
            ' Only the temporary copy is deleted on failure; a source folder under g_PlanHome is
            ' never removed here.
            If bScorePathExists Then
                DeletePlanCopy(sScorePath)
            End If
            Exit Function
        End If
        ' Source table names are captured before Create, and target names are read after it, so
        ' the copy goes from the loaded plan's tables to those the object holds once Create has
        ' run.
        Dim sFromGeogTable As String = PlanObject.PlanGeogTable
        Dim sFromTable As String = PlanObject.PlanTable

        PlanObject.PlanSeries = nPlanSerie
        PlanObject.PlanDescription = sDescription

        Dim bRes3 As Boolean = Me.Create(PlanObject)
        If bRes3 = False Then
            If bScorePathExists Then
                DeletePlanCopy(sScorePath)
            End If
            Exit Function
        End If
        Dim sToGeogTable As String = PlanObject.PlanGeogTable
        CopyFeatureClass(sFromGeogTable, sToGeogTable, PlanObject.PlanName)
        Dim sToPlanTable As String = PlanObject.PlanTable
        CopyPlanRecords(sFromTable, sToPlanTable)

        sSaveFile = System.IO.Path.Combine(g_PlanHome, PlanObject.PlanName)
        sLoadFile = System.IO.Path.Combine(sScorePath, "plan.jpg")
        sSaveFile = System.IO.Path.Combine(sSaveFile, "plan.jpg")
        ' Overwrite is True because the new folder was just copied from the template and may
        ' already hold a plan.jpg.
        System.IO.File.Copy(sLoadFile, sSaveFile, True)
        sLoadFile = ""
        LogPlanAction(dxPlanHistory.dxActionCreateNewVersion, PlanObject, PlanObject.PlanName & " from plan " & sPlanName)
        If bScorePathExists Then
            DeletePlanCopy(sScorePath)
        End If
        Return True

    End Function


    Public Property PathName() As String
        Get
            On Error GoTo ErrorHandler
            Return m_pPathName
ErrorHandler:
            MsgBox("Error in PathName. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Path Name")
        End Get


        Set(ByVal Value As String)
            On Error GoTo ErrorHandler
            m_pPathName = Value
            ' The message only warns; the value is stored even when the check fails.
            If Not System.IO.File.Exists(m_pPathName) Then
                MsgBox("Error DistDBM: Plan DB23 " & m_pPathName & " does not exist")
            End If
            Exit Property
ErrorHandler:
            MsgBox("Error in PathName. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Path Name")
        End Set
    End Property


    Public Property ActivePlan() As esriDistGenPlan.IPlanProperties
        Get
            On Error GoTo ErrorHandler
            Return m_pActivePlan
ErrorHandler:
            MsgBox("Error in ActivePlan. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Active Plan")
        End Get


        Set(ByVal value As esriDistGenPlan.IPlanProperties)
            On Error GoTo ErrorHandler
            ' A fresh DxAdmin_ado is built on each assignment, so connection strings always come
            ' from the new plan's workspace path.
            g_DxAdmin = New DxAdmin_ado

            g_DxAdmin.DXWSPath = value.PlanWorkspacePath
            ' With an empty workspace path the connections keep their previous strings; only the
            ' stored plan and g_DxSql change. The user connection is opened here, while the data
            ' connection only gets its string, since callers such as Create connect and disconnect
            ' it around their own work.
            If value.PlanWorkspacePath <> "" Then
                g_conDxUser.ConnectString = g_DxAdmin.GetDxUserConnectString
                g_conDxUser.Connect()
                g_conDxData.ConnectString = g_DxAdmin.GetDxDataConnectString
            End If

            ' The plan is stored only after the connection setup succeeds; an error before this
            ' line leaves the previous active plan in place.
            m_pActivePlan = value
            g_ActivePlan = value
            g_DxSql.PlanProperties = value
            Exit Property
ErrorHandler:
            MsgBox("Error in ActivePlan. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Active Plan")
        End Set

    End Property

    ''' <summary>
    ''' Rebuilds three saved queries in the workspace database, one each for current districts,
    ''' selected-feature assignments and proposed districts. Each selects the plan's ID and name
    ''' columns plus one column for every var marked status='ON' in the plan's VarSets XML.
    ''' </summary>
    Private Sub UpdateStatsQueries(ByRef pPlanProps As esriDistGenPlan.IPlanProperties)
        Dim u As Integer
        On Error GoTo ErrorHandler
        Dim xpathDoc As System.Xml.XmlDocument
        Dim xpathvarsetsNodes As System.Xml.XmlNodeList
        Dim xpathvarNodeI As Object
        Dim pDAOMgr As DAOMgr
        pDAOMgr = New DAOMgr
        Dim sPafUnionSql, sPafAsgnSql, sPafPropSql As String
        Dim sWSPath As String = pPlanProps.PlanWorkspacePath
        pDAOMgr.FileName = sWSPath

        Dim sSourceGeogTable As String
        Dim sPlanTable As String
        Dim sSourceGeogKeyFld As String
        Dim sPlanKeyFld As String
        Dim nPlanId As Integer

        Dim UniverseField, sDxFld1 As String

        ' CensusGeogType 1 means block-level planning, which joins against the attribute table and
        ' its key; any other value uses the geography table and its key.
        If pPlanProps.CensusGeogType = 1 Then 'planning with blocks
            sSourceGeogTable = pPlanProps.CensusAttrTable
            sSourceGeogKeyFld = pPlanProps.SAKeyFld
        Else
            sSourceGeogTable = pPlanProps.CensusGeogTable
            sSourceGeogKeyFld = pPlanProps.SGKeyFld
        End If
        sPlanTable = pPlanProps.PlanTable

        sPlanKeyFld = pPlanProps.SGKeyFld
        nPlanId = pPlanProps.PlanID


        Dim varName As String
        Dim sqlPart As String

        UniverseField = pPlanProps.UniverseFieldName
        sDxFld1 = pPlanProps.DistrictCaption


        Dim sVarSetsXmlString As String
        sVarSetsXmlString = pPlanProps.VarSetsXml
        xpathDoc = New System.Xml.XmlDocument
        xpathDoc.LoadXml(sVarSetsXmlString)

        sPafUnionSql = ""
        sPafAsgnSql = ""
        sPafPropSql = ""

        sPafUnionSql = sPafUnionSql + "SELECT [" + sPlanTable + "].[DIST_ID] AS DIST_ID, "
        sPafUnionSql = sPafUnionSql + "[" + sPlanTable + "].[DIST_NAME] AS " + sDxFld1 + ", "

        sPafAsgnSql = sPafAsgnSql + "SELECT [" + sPlanTable + "].[PROP_ID] AS PROP_ID, "
        sPafAsgnSql = sPafAsgnSql + "[" + sPlanTable + "].[PROP_NAME] AS " + sDxFld1 + ", "

        sPafPropSql = sPafPropSql + "SELECT [" + sPlanTable + "].[PROP_ID] AS PROP_ID, "
        sPafPropSql = sPafPropSql + "[" + sPlanTable + "].[PROP_NAME] AS " + sDxFld1 + ", "

        ' Each ON var adds "sqlpart AS name". For two vars A and B the list ends "…AS District,
        ' sumA AS A, sumB AS B ". The last node gets no comma, judged by u, which counts nodes
        ' whose name is empty too.
        xpathvarsetsNodes = xpathDoc.SelectNodes("vars/var[@status='ON']")
        ' FROM, WHERE and GROUP BY are added whether or not any var is ON.
        If xpathvarsetsNodes.Count > 0 Then
            For Each xpathvarNodeI In xpathvarsetsNodes
                u = u + 1
                varName = GetAttributeValue(xpathvarNodeI, "name")
                ' Vars with an empty name are skipped, which can leave a trailing ", " when the
                ' last node is skipped; the TrimEnd below removes it.
                If Len(varName) > 0 Then
                    sqlPart = GetAttributeValue(xpathvarNodeI, "sqlpart")
                    If u = xpathvarsetsNodes.Count Then
                        sPafUnionSql = sPafUnionSql + sqlPart + " AS " + varName + " "
                        sPafAsgnSql = sPafAsgnSql + sqlPart + " AS " + varName + " "
                        sPafPropSql = sPafPropSql + sqlPart + " AS " + varName + " "
                    Else
                        sPafUnionSql = sPafUnionSql + sqlPart + " AS " + varName + ", "
                        sPafAsgnSql = sPafAsgnSql + sqlPart + " AS " + varName + ", "
                        sPafPropSql = sPafPropSql + sqlPart + " AS " + varName + ", "
                    End If
                End If
            Next xpathvarNodeI
        End If
            ' The trim also removes the ", " left after the name column when no var is ON, keeping
            ' the SELECT list valid.
            sPafUnionSql = sPafUnionSql.TrimEnd(" "c, ","c) + " "
            sPafAsgnSql = sPafAsgnSql.TrimEnd(" "c, ","c) + " "
            sPafPropSql = sPafPropSql.TrimEnd(" "c, ","c) + " "

            'where for benefit of show stats only
            sPafUnionSql = sPafUnionSql + "FROM " + sSourceGeogTable + " INNER JOIN " + sPlanTable + " ON [" + sPlanTable + "].[" + sPlanKeyFld + "]=[" + sSourceGeogTable + "].[" + sSourceGeogKeyFld + "] where " + UniverseField + " > 0"
            sPafUnionSql = sPafUnionSql + " GROUP BY [" + sPlanTable + "].[DIST_ID], [" + sPlanTable + "].[DIST_NAME]; "

            ' The assignment query restricts rows to the plan's selection table, whose name ends
            ' in the numeric plan ID, e.g. plan 7 uses DX_SelectedFeatures_7.
            sPafAsgnSql = sPafAsgnSql + "FROM (DX_SelectedFeatures_" + CStr(nPlanId) + " INNER JOIN " + sSourceGeogTable + " ON [DX_SelectedFeatures_" + CStr(nPlanId) + "].[" + sPlanKeyFld + "]=[" + sSourceGeogTable + "].[" + sSourceGeogKeyFld + "]) INNER JOIN " + sPlanTable + " ON [" + sSourceGeogTable + "].[" + sSourceGeogKeyFld + "]=[" + sPlanTable + "].[" + sPlanKeyFld + "] where " + UniverseField + " > 0"
            sPafAsgnSql = sPafAsgnSql + " GROUP BY [" + sPlanTable + "].[PROP_ID], [" + sPlanTable + "].[PROP_NAME]; "

            ' The proposed query joins the source key field to the plan key field.
            sPafPropSql = sPafPropSql + "FROM " + sSourceGeogTable + " INNER JOIN " + sPlanTable + " ON [" + sSourceGeogTable + "].[" + sSourceGeogKeyFld + "]=[" + sPlanTable + "].[" + sPlanKeyFld + "] where " + UniverseField + " > 0"
            sPafPropSql = sPafPropSql + " GROUP BY [" + sPlanTable + "].[PROP_ID], [" + sPlanTable + "].[PROP_NAME]; "

        Dim sWSPath2 As String
        sWSPath2 = pPlanProps.PlanWorkspacePath

        'update planwks stats
        pDAOMgr.OpenDB()
        ' Query names carry the plan ID, so each plan has its own DX_STATS_CURR_, DX_STATS_ASGN_
        ' and DX_STATS_PROP_ queries in the shared workspace database.
        Call pDAOMgr.UpdateQuery("DX_STATS_CURR_" + CStr(pPlanProps.PlanID), sPafUnionSql, sPlanTable)
        Call pDAOMgr.UpdateQuery("DX_STATS_ASGN_" + CStr(pPlanProps.PlanID), sPafAsgnSql, sPlanTable)
        Call pDAOMgr.UpdateQuery("DX_STATS_PROP_" + CStr(pPlanProps.PlanID), sPafPropSql, sPlanTable)
        Call pDAOMgr.CloseDB()
        ' Lets the UI process pending messages after the database work.
        System.Windows.Forms.Application.DoEvents()
        GoTo Cleanup
' The handler falls through into Cleanup, so errors are reported but not passed on to the caller.
ErrorHandler:
        MsgBox("Error in UpdateStatsQueries. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Update Statistics")
        ' CloseDB does nothing when no database is open.
        pDAOMgr.CloseDB()
Cleanup:
        xpathDoc = Nothing
        xpathvarsetsNodes = Nothing
        xpathvarNodeI = Nothing
        pDAOMgr = Nothing
    End Sub

    ''' <summary>
    ''' Runs the given SQL on an already open connection; errors are shown in a message box and not
    ''' passed on.
    ''' </summary>
    Private Sub UpdateQuery(ByRef cnn As OleDbConnection, ByVal sQueryName As String, ByVal sSql As String)
        On Error GoTo ErrorHandler
        Dim com1 As OleDbCommand = New OleDbCommand(sSql, cnn)
        com1.ExecuteNonQuery()
        com1 = Nothing
        Exit Sub
ErrorHandler:
        MsgBox("Error in UpdateQuery. Error number: " & CStr(Err.Number) & " Description: " & Err.Description, MsgBoxStyle.Information, "Update Query")
    End Sub


    ''' <summary>
    ''' Reads the folder globals once, so later changes to g_Templates or g_PlanHome do not affect
    ''' an existing instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        m_pTemplates = g_Templates

        ' get the directory where the plans are located
        m_pPlanHome = g_PlanHome

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Releases the active plan reference and records the shutdown in the log.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_pActivePlan = Nothing
        Write2Log("PlanWorkspace Class Terminating")
    End Sub

    ''' <summary>
    ''' Builds an OLE DB connection string from the global provider, e.g.
    ''' "Provider=&lt;g_DataProvider&gt;; Data Source=&lt;sWSPath&gt;", without checking that the
    ''' path exists.
    ''' </summary>
    Public Function GetADOWSString(ByVal sWSPath As String) As String
        Return "Provider=" & g_DataProvider & "; Data Source=" & sWSPath
    End Function
End Class
