' Writes a plan's properties, district statistics and geography settings as a hand-built XML file
' next to the plan's geodatabase, then saves that file into the plan's database row. WritePlanXML
' opens the module-level file handle f, writes each section with PrintLine, and calls
' WriteDistStatsGen partway through; that routine writes into the same open handle, so f and dq
' must be set before it runs. Once the file is closed, StoreXMLInDB reads it back from disk into a
' blob column. WriteDistStats writes the same columns-and-rowset layout from a SQL query, and
' GetAttributeValue reads one attribute from a late-bound node.
Option Strict Off
Option Explicit On

Imports esriDistGenPlan
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports System.Globalization
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module WriteXmlPlan
    Const c_sModuleFileName As String = "C:\prjs\AIDistricting\Source\DatabaseManager\dbmdist\WriteXmlPlan.bas"

    ''' <summary>
    ''' Holds the query result in WriteDistStats between the query and the row loop; it is set to
    ''' Nothing once the rows are written.
    ''' </summary>
    Dim dtPlan As DataTable
    ''' <summary>
    ''' File number shared by every writer in the module; WritePlanXML assigns it with FreeFile, and
    ''' the statistics writers print into it assuming it is still open.
    ''' </summary>
    Dim f As Short 'File handle
    ''' <summary>
    ''' Set to Chr(34) in WritePlanXML; row ids and GetAttributeString use it, so until WritePlanXML
    ''' has run it is empty and their quotes are missing.
    ''' </summary>
    Dim dq As String 'Double Quote
    Dim pPlanObject As IPlanProperties 'Plan as created in InitPlan


    ''' <summary>
    ''' Returns True once the file is written and closed, even if the database save fails; any
    ''' runtime error jumps to EH, which shows a message and leaves the result at its default False.
    ''' </summary>
    Public Function WritePlanXML(ByRef PlanObject As IPlanProperties) As Boolean
        On Error GoTo EH

        pPlanObject = PlanObject
        dq = Chr(34)

        'out put xml file
        Dim sXmlFile As String
        ' This default path is replaced by the plan-specific path before the file is opened.
        sXmlFile = "C:\TEMP\dxplan.xml"
        
        Dim startTime As String
        ' The current time of day, formatted once, becomes the time attribute of the DxPlan
        ' element.
        startTime = VB6.Format(TimeOfDay, "c")

        Dim PlanGdbPath As String
        Dim PlanGdbName As String
        Dim PlanFolder As String
        Dim PlanXMLName As String
        Dim sPlanXMLFile As String

        'XML file goes in the parent folder of the gdb
        PlanGdbPath = PlanObject.PlanWorkspacePath
        ' The file name is the plan name plus ".xml" inside the folder returned here, so a plan
        ' named P1 gives P1.xml in that folder.
        PlanFolder = Utilities.GetDXMFolder(PlanGdbPath)

        PlanGdbName = PlanObject.PlanName
        PlanXMLName = PlanGdbName + ".xml"
        sPlanXMLFile = System.IO.Path.Combine(PlanFolder, PlanXMLName)
        sXmlFile = sPlanXMLFile

        'open file
        f = FreeFile()
        ' Output mode creates the file or empties an existing one, so each call replaces the
        ' plan's earlier XML.
        FileOpen(f, sXmlFile, OpenMode.Output)

        'write plan properties
        PrintLine(f, "<DxDist>")
        PrintLine(f, SPC(3), "<DxPlan time=" & dq & startTime & dq & ">")
        PrintLine(f, SPC(6), "<Properties>")
        ' Values are inserted as they stand, without escaping, except the plan name, description,
        ' user details and comments, which are escaped. A space comes before each closing tag, so a
        ' reader has to trim element text.
        PrintLine(f, SPC(9), "<PlanID>" & pPlanObject.PlanID & " </PlanID>")
        PrintLine(f, SPC(9), "<PlanName>" & System.Security.SecurityElement.Escape(pPlanObject.PlanName) & " </PlanName>")
        PrintLine(f, SPC(9), "<PlanTable>" & pPlanObject.PlanTable & " </PlanTable>")
        PrintLine(f, SPC(9), "<PlanGeogTable>" & pPlanObject.PlanGeogTable & " </PlanGeogTable>")
        PrintLine(f, SPC(9), "<PlanStatsTable>" & pPlanObject.PlanStatsTable & " </PlanStatsTable>")
        PrintLine(f, SPC(9), "<PlanDescription>" & System.Security.SecurityElement.Escape(pPlanObject.PlanDescription) & " </PlanDescription>")
        PrintLine(f, SPC(9), "<PlanSeries>" & pPlanObject.PlanSeries & " </PlanSeries>")
        PrintLine(f, SPC(9), "<PlanVersion>" & pPlanObject.PlanVersion & " </PlanVersion>")
        PrintLine(f, SPC(9), "<PlanGroupID>" & pPlanObject.PlanGroupID & " </PlanGroupID>")
        PrintLine(f, SPC(9), "<PlanGroupName>" & pPlanObject.PlanGroupName & " </PlanGroupName>")
        PrintLine(f, SPC(9), "<PlanGroupType>" & pPlanObject.PlanGroupType & " </PlanGroupType>")
        PrintLine(f, SPC(9), "<PlanGroupDesc>" & pPlanObject.PlanGroupDesc & " </PlanGroupDesc>")
        PrintLine(f, SPC(9), "<PlanGeogType>" & pPlanObject.PlanGeogType & " </PlanGeogType>")
        PrintLine(f, SPC(9), "<MaxLevel>" & pPlanObject.MaxLevel & " </MaxLevel>")
        PrintLine(f, SPC(9), "<PlanType>" & pPlanObject.PlanType & " </PlanType>")
        PrintLine(f, SPC(9), "<IsArchived>" & pPlanObject.IsArchived & " </IsArchived>")
        PrintLine(f, SPC(9), "<Year>" & pPlanObject.Year & " </Year>")
        PrintLine(f, SPC(9), "<State>" & pPlanObject.State & " </State>")
        PrintLine(f, SPC(9), "<PlanWorkspacePath>" & pPlanObject.PlanWorkspacePath & " </PlanWorkspacePath>")
        PrintLine(f, SPC(9), "<DateSubmitted>" & pPlanObject.DateSubmitted & " </DateSubmitted>")
        PrintLine(f, SPC(9), "<SubmittedByName>" & pPlanObject.SubmittedByName & " </SubmittedByName>")
        PrintLine(f, SPC(9), "<SubmittedByOrg>" & pPlanObject.SubmittedByOrg & " </SubmittedByOrg>")
        PrintLine(f, SPC(9), "<SubmittedByAddress>" & pPlanObject.SubmittedByAddress & " </SubmittedByAddress>")
        PrintLine(f, SPC(9), "<SubmittedByPhone>" & pPlanObject.SubmittedByPhone & " </SubmittedByPhone>")
        PrintLine(f, SPC(9), "<SubmittedByEmail>" & pPlanObject.SubmittedByEmail & " </SubmittedByEmail>")
        PrintLine(f, SPC(9), "<SubmittedByFax>" & pPlanObject.SubmittedByFax & " </SubmittedByFax>")
        ' Formatting with the en-US culture keeps the creation date in one layout whatever the
        ' machine's regional settings are.
        PrintLine(f, SPC(9), "<DateCreated>" & pPlanObject.DateCreated.ToString(New CultureInfo("en-US")) & " </DateCreated>")
        PrintLine(f, SPC(9), "<CreatedByName>" & pPlanObject.CreatedByName & " </CreatedByName>")
        PrintLine(f, SPC(9), "<CreatedByOrg>" & pPlanObject.CreatedByOrg & " </CreatedByOrg>")
        PrintLine(f, SPC(9), "<UserName>" & System.Security.SecurityElement.Escape(pPlanObject.UserName) & " </UserName>")
        PrintLine(f, SPC(9), "<UserOrg>" & System.Security.SecurityElement.Escape(pPlanObject.UserOrg) & " </UserOrg>")
        PrintLine(f, SPC(9), "<UserAddress>" & System.Security.SecurityElement.Escape(pPlanObject.UserAddress) & " </UserAddress>")
        PrintLine(f, SPC(9), "<UserPhone>" & System.Security.SecurityElement.Escape(pPlanObject.UserPhone) & " </UserPhone>")
        PrintLine(f, SPC(9), "<UserEmail>" & System.Security.SecurityElement.Escape(pPlanObject.UserEmail) & " </UserEmail>")
        PrintLine(f, SPC(9), "<UserFax>" & System.Security.SecurityElement.Escape(pPlanObject.UserFax) & " </UserFax>")
        PrintLine(f, SPC(9), "<Analysis>" & pPlanObject.Analysis & " </Analysis>")
        ' Empty comments give a self-closing element. Comments are split on CRLF only: "a" &
        ' vbCrLf & "b" gives two parts, so each trimmed, escaped line is printed inside an open
        ' and close tag, while text without CRLF goes inline in one element.
        If Len(pPlanObject.Comments) = 0 Then
            PrintLine(f, SPC(9), "<Comments/>")
        Else
            Dim cLines, i
            cLines = Split(pPlanObject.Comments, vbCrLf)
            If UBound(cLines) = 0 Then
                PrintLine(f, SPC(9), "<Comments>" & System.Security.SecurityElement.Escape(pPlanObject.Comments) & "</Comments>")
            Else
                PrintLine(f, SPC(9), "<Comments>")
                For i = 0 To UBound(cLines)
                    PrintLine(f, SPC(9), System.Security.SecurityElement.Escape(Trim(cLines(i))))
                Next
                PrintLine(f, SPC(9), "</Comments>")
            End If
        End If
        ' History is printed as it stands, so it must already be well-formed XML to keep the file
        ' readable.
        PrintLine(f, SPC(9), pPlanObject.History)
        PrintLine(f, SPC(6), "</Properties>")

        PrintLine(f, SPC(6), "<Statistics>")
        PrintLine(f, SPC(9), "<CensusAttrID>" & pPlanObject.CensusAttrID & " </CensusAttrID>")
        PrintLine(f, SPC(9), "<CensusAttrName>" & pPlanObject.CensusAttrName & " </CensusAttrName>")
        PrintLine(f, SPC(9), "<CensusAttrTable>" & pPlanObject.CensusAttrTable & " </CensusAttrTable>")
        PrintLine(f, SPC(9), "<CensusAttrDesc>" & pPlanObject.CensusAttrDesc & " </CensusAttrDesc>")
        ' Unlike the other elements, this one also has a space after its opening tag.
        PrintLine(f, SPC(9), "<NumDistricts> " & pPlanObject.NumDistricts & " </NumDistricts>")
        PrintLine(f, SPC(9), "<DistrictCaption>" & pPlanObject.DistrictCaption & " </DistrictCaption>")
        PrintLine(f, SPC(9), "<SA_JoinKeyFld>" & pPlanObject.SAKeyFld & " </SA_JoinKeyFld>")
        PrintLine(f, SPC(9), "<TotalPop>" & pPlanObject.TotalPop & " </TotalPop>")
        PrintLine(f, SPC(9), "<IdealPop>" & pPlanObject.IdealPop & " </IdealPop>")

        PrintLine(f, SPC(9), "<DistStats>")
        ' The variable-set XML is inserted verbatim ahead of the columns and rowset that
        ' WriteDistStatsGen adds to the same DistStats element.
        PrintLine(f, SPC(12), pPlanObject.VarSetsXml)

        ' Errors inside WriteDistStatsGen are handled there, so writing continues with the closing
        ' tags even if the statistics are partial or missing.
        Call WriteDistStatsGen(pPlanObject)

        PrintLine(f, SPC(9), "</DistStats>")
        PrintLine(f, SPC(6), "</Statistics>")

        PrintLine(f, SPC(6), "<Geography>")
        PrintLine(f, SPC(9), "<CensusGeogID>" & pPlanObject.CensusGeogID & " </CensusGeogID>")
        PrintLine(f, SPC(9), "<CensusGeogName>" & pPlanObject.CensusGeogName & " </CensusGeogName>")
        PrintLine(f, SPC(9), "<CensusGeogTable>" & pPlanObject.CensusGeogTable & " </CensusGeogTable>")
        PrintLine(f, SPC(9), "<CensusGeogType>" & pPlanObject.CensusGeogType & " </CensusGeogType>")
        PrintLine(f, SPC(9), "<CensusGeogDesc>" & pPlanObject.CensusGeogDesc & " </CensusGeogDesc>")
        PrintLine(f, SPC(9), "<SG_JoinKeyFld>" & pPlanObject.SGKeyFld & " </SG_JoinKeyFld>")
        PrintLine(f, SPC(9), "<SG_JoinKeyFldType>" & pPlanObject.SGKeyFldType & " </SG_JoinKeyFldType>")
        PrintLine(f, SPC(9), "<SG_JoinKeyFldWidth>" & pPlanObject.SGKeyFldWidth & " </SG_JoinKeyFldWidth>")
        PrintLine(f, SPC(9), "<UniverseFieldName>" & pPlanObject.UniverseFieldName & " </UniverseFieldName>")
        PrintLine(f, SPC(9), "<TargetFieldName>" & pPlanObject.TargetFieldName & " </TargetFieldName>")
        PrintLine(f, SPC(9), "<TotalTargetValue>" & pPlanObject.TotalTargetValue & " </TotalTargetValue>")

        PrintLine(f, SPC(9), "<SymbologyType>" & pPlanObject.SymbologyType & " </SymbologyType>")
        PrintLine(f, SPC(9), "<FillType>" & pPlanObject.FillType & " </FillType>")
        ' Both colour fragments are printed as supplied, without escaping or wrapping.
        PrintLine(f, SPC(9), pPlanObject.ColorsXML)
        PrintLine(f, SPC(9), pPlanObject.SingleColorXML)
        PrintLine(f, SPC(6), "</Geography>")
        PrintLine(f, SPC(3), "</DxPlan>")
        PrintLine(f, "</DxDist>")
        PrintLine(f)
        ' The file has to be closed here because StoreXMLInDB loads it from disk.
        FileClose(f)

        'write results to database
        If Not StoreXMLInDB(pPlanObject, sPlanXMLFile) Then
            MsgBox("Failed to store the plan XML file to the database.", vbInformation, "Saving XML")
        End If

        WritePlanXML = True

        Exit Function
EH:
        ' Closes the handle so a partly written file is not left open after an error.
        FileClose(f)
        MsgBox("Error in WritePlanXML. " & _
                "Error number: " & Err.Number & _
                " Description: " & Err.Description, _
                MsgBoxStyle.Information, "Write Plan XML")

    End Function

    ''' <summary>
    ''' Opens the plan workspace, loads the XML file into a memory blob stream, and writes that
    ''' stream into PLAN_XML of the first DX_PLAN_DATA row that matches the plan id. It returns True
    ''' when no error occurs, including when no row matches and nothing is updated.
    ''' </summary>
    Private Function StoreXMLInDB(ByRef pPlanProps As IPlanProperties, ByVal sPlanXMLFile As String) As Boolean
        On Error GoTo EH
        Dim pTable As ITable
        Dim pFeatWksp As IFeatureWorkspace
        Dim pWSAdmin As DxAdmin_ado
        Dim oCursor As ICursor
        Dim pRow As IRow
        Dim pBlobStream As IMemoryBlobStream
        Dim pQF As IQueryFilter
        Dim bRetVal As Boolean

        pWSAdmin = New DxAdmin_ado
        bRetVal = False

        pWSAdmin.DXWSPath = pPlanProps.PlanWorkspacePath
        pFeatWksp = pWSAdmin.GetDxWorkspace(pPlanProps.PlanWorkspacePath)
        pTable = pFeatWksp.OpenTable("DX_PLAN_DATA")

        pBlobStream = New MemoryBlobStream
        pBlobStream.LoadFromFile(sPlanXMLFile)

        pQF = New QueryFilter
        ' The id is concatenated as an unquoted number, so plan 12 gives the filter PLAN_ID = 12.
        pQF.WhereClause = "PLAN_ID = " & pPlanProps.PlanID
        pQF.SubFields = "*"
        ' An update cursor is needed because UpdateRow writes the changed row back through it;
        ' False requests a non-recycling cursor.
        oCursor = pTable.Update(pQF, False)
        pRow = oCursor.NextRow

        If Not pRow Is Nothing Then
            ' The blob stream object is assigned as the field value; the row is only saved by the
            ' UpdateRow call that follows.
            pRow.Value(pRow.Fields.FindField("PLAN_XML")) = pBlobStream
            oCursor.UpdateRow(pRow)
        End If
        bRetVal = True

        ' Skips the error message; both the success path and the error path reach the same
        ' cleanup.
        GoTo CleanUp
EH:
        MsgBox("Error in StoreXMLInDB. " & _
                "Error number: " & Err.Number & _
                " Description: " & Err.Description, MsgBoxStyle.Information, "Store XML")
CleanUp:
        ' Releasing the COM cursor frees it right away rather than waiting for garbage collection.
        If Not oCursor Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(oCursor)
        pTable = Nothing
        oCursor = Nothing
        pBlobStream = Nothing
        pQF = Nothing
        pRow = Nothing

        ' bRetVal becomes True only after the update step, so any earlier error leaves the result
        ' False.
        StoreXMLInDB = bRetVal

    End Function

    ''' <summary>
    ''' Connects g_conDxData if needed, runs the current-statistics SQL, and writes a columns list
    ''' and a rowset in the same layout as WriteDistStatsGen. It has no error handler, so any error
    ''' goes to the caller's handler.
    ''' </summary>
    Private Sub WriteDistStats()

        Dim c As DataColumn
        Dim v As DataColumnCollection
        Dim sVal As String
        Dim i As Integer
        Dim j As Short
        Dim r As Integer
        Dim sSql As String

        'Open data
        If Not g_conDxData.IsConnected Then
            g_conDxData.ConnectString = g_DxAdmin.GetDxDataConnectString
            g_conDxData.Connect()
        End If

        'Get stats for current district
        sSql = g_DxSql.GetCurrentStatsSql
        dtPlan = g_conDxData.ExecuteSql(sSql)

        v = dtPlan.Columns
        ' Both the column list and the rows are written only when the result has a column
        ' collection, and the disconnect happens only on that path.
        If Not v Is Nothing Then
            PrintLine(f, SPC(12), "<columns>")
            For j = 0 To v.Count - 1
                c = v.Item(j)
                PrintLine(f, SPC(15), "<col> " & c.ColumnName & " </col>")
            Next j
            PrintLine(f, SPC(12), "</columns>")

            ' Row ids start at 1 and count up, separate from the zero-based loop index.
            r = 1
            PrintLine(f, SPC(12), "<rowset>")
            For i = 0 To dtPlan.Rows.Count - 1
                PrintLine(f, SPC(15), "<row id=" & dq & r & dq & ">")
                For j = 0 To v.Count - 1
                    c = v.Item(j)
                    ' When a column's type name equals one of these two strings, a placeholder is
                    ' written instead of the value; every other column is written with ToString.
                    Select Case c.DataType.FullName
                        Case "System.Data.OracleClient.OracleType.Blob"
                            sVal = "[LongBinary]"
                        Case "System.Data.OracleClient.OracleType.CLOB"
                            sVal = "[Memo]"
                        Case Else
                            sVal = dtPlan.Rows(i).Item(j).ToString
                    End Select
                    PrintLine(f, SPC(18), "<val> " & sVal & " </val>")
                Next j
                r = r + 1
                PrintLine(f, SPC(15), "</row>")
            Next i
            PrintLine(f, SPC(12), "</rowset>")

            dtPlan = Nothing
            g_conDxData.Disconnect()
        End If

    End Sub

    ''' <summary>
    ''' Reads every row of the table DX_STATS_CURR_ followed by the plan id (plan 7 reads
    ''' DX_STATS_CURR_7) and writes the field names, then one row element per record. Output goes to
    ''' the handle already opened by WritePlanXML.
    ''' </summary>
    Private Sub WriteDistStatsGen(ByRef pPlanProps As IPlanProperties)
        On Error GoTo EH

        Dim pColumn As IField
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pFeatWksp As IFeatureWorkspace
        Dim pWSAdmin As DxAdmin_ado
        Dim nPlanID As Integer
        Dim sStatsTable As String
        Dim sVal As Object
        Dim i As Short
        Dim r As Integer

        'Open data
        pWSAdmin = New DxAdmin_ado
        pWSAdmin.DXWSPath = pPlanProps.PlanWorkspacePath
        pFeatWksp = pWSAdmin.GetDxWorkspace(pPlanProps.PlanWorkspacePath)

        nPlanID = pPlanProps.PlanID
        sStatsTable = "DX_STATS_CURR_" & nPlanID

        pTable = pFeatWksp.OpenTable(sStatsTable)
        If Not pTable Is Nothing Then
            'get the columns
            PrintLine(f, SPC(12), "<columns>")
            For i = 0 To pTable.Fields.FieldCount - 1
                PrintLine(f, SPC(15), "<col> " & pTable.Fields.FIELD(i).Name & " </col>")
            Next i
            PrintLine(f, SPC(12), "</columns>")

            ' A Nothing filter returns every row; False requests a non-recycling cursor.
            pCursor = pTable.Search(Nothing, False)
            pRow = pCursor.NextRow
            r = 1
            PrintLine(f, SPC(12), "<rowset>")
            While Not (pRow Is Nothing)
                PrintLine(f, SPC(15), "<row id=" & dq & r & dq & ">")
                For i = 0 To pRow.Fields.FieldCount - 1
                    sVal = pRow.Value(i)
                    ' InStr returns the 1-based position, so any field whose upper-cased name
                    ' contains "_P" counts, not only a suffix. A numeric value there is rounded to
                    ' two decimals, for example 12.3456 becomes 12.35.
                    If InStr(UCase(pRow.Fields.FIELD(i).Name), "_P") > 0 AndAlso IsNumeric(sVal) Then
                        sVal = Math.Round(sVal, 2)
                    End If
                    ' Values are written without escaping, with a space on each side inside the
                    ' val tags.
                    PrintLine(f, SPC(18), "<val> " & sVal & " </val>")
                Next i
                pRow = pCursor.NextRow
                r = r + 1
                PrintLine(f, SPC(15), "</row>")
            End While
            PrintLine(f, SPC(12), "</rowset>")
        End If

        ' The cursor is released on the normal exit as well as in the error handler below.
        If Not pCursor Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        Exit Sub

EH:
        ' After the message the routine returns normally, so WritePlanXML goes on and closes the
        ' DistStats element after whatever rows were written.
        If Not pCursor Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        MsgBox("Error in WriteDistStatsGen. " & _
               "Error number: " & Err.Number & _
               " Description: " & Err.Description, _
               MsgBoxStyle.Information, "Write Statistics")

    End Sub

    ''' <summary>
    ''' Builds key="value" with dq, for example ("id", "3") gives id="3"; the value is not escaped.
    ''' </summary>
    Private Function GetAttributeString(ByRef key As String, ByRef val_Renamed As String) As String
        GetAttributeString = key & "=" & dq & val_Renamed & dq
    End Function

    ''' <summary>
    ''' Late-bound lookup that reads the node's Attributes collection and looks the name up with
    ''' getNamedItem. It returns "" when the node or the attribute is missing. On an error it shows
    ''' a message and returns the function's default value, Nothing.
    ''' </summary>
    Public Function GetAttributeValue(ByRef pNode As Object, ByVal sAttrName As String) As String
        On Error GoTo EH
        If Not pNode Is Nothing Then ' Node has attributes
            Dim pAttributes As Object
            Dim pAttributeNode As Object
            pAttributes = pNode.Attributes
            pAttributeNode = pAttributes.getNamedItem(sAttrName)
            If Not pAttributeNode Is Nothing Then
                GetAttributeValue = pAttributeNode.Value
            Else
                GetAttributeValue = ""
            End If
        Else
            GetAttributeValue = ""
        End If

        Exit Function

EH:
        MsgBox("Error in GetAttribute function. " _
                & CStr(Err.Number) & " " & Err.Description)

    End Function

End Module
