Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Runtime.InteropServices
<ProgId("DxSQLADO_NET.DxSQLADO")> _
Public Class DxSQLADO

    ''' <summary>
    ''' Shared document created in the constructor and reloaded on every call to GetStatVarsSql.
    ''' </summary>
    Private oDom As XmlDocument
    ''' <summary>
    ''' Each builder overwrites this list, so it holds only the nodes from the last call.
    ''' </summary>
    Private oNodeList As XmlNodeList

    ''' <summary>
    ''' Every builder reads the plan, so PlanProperties must be set before any of them is called.
    ''' </summary>
    Private m_pPlanObj As esriDistGenPlan.IPlanProperties
    ''' <summary>
    ''' Cached select list used only by GetStatsViewDDL. It is rebuilt when the plan is set or
    ''' UpdateStatVariables is called, and otherwise keeps the variables from the last rebuild.
    ''' </summary>
    Private m_StatVarsSql As String

    '=====================================================================
    '   this module is used to update the dxstats, dxstats are replaced by 
    '   a dxstats/dxstats1 (temp table) and then dynamically queried/viewed 
    'by the districting/report programs.  This module represents one of the
    'few classes/module in Districting, which needs to be kept in multiple
    'versions.  When creating the 9.2 version of the product, be sure to 
    'update that version of this module.
    '======================================================================
    '
    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\DxSQLADO.cls"

    '=======================================================================
    'Functions for making the new view out of the table DXStats
    '======================================================================
    Public Function GetStatsViewDDL2(ByVal plan As esriDistGenPlan.IPlanProperties) As String
        Dim sql As String
        Dim select_sql As String
        Dim viewname As String
        sql = Nothing

        ' The view body comes from the plan set through PlanProperties; the plan argument supplies
        ' only the view name.
        select_sql = GetCurrentStatsSql()

        ' Use planID for view name
        viewname = "dxstats_" & plan.PlanID
        ' The view name is built from the plan id; plan 7 gives dxstats_7.
        sql = sql & "create view " & viewname & " as " 'For Oracle
        sql = sql & select_sql 'For Both Oracle and MSAccesss

        WriteLog.Write2Log(sql)

        GetStatsViewDDL2 = sql

    End Function
    Public Function GetStatsViewDDL() As String
        Dim sql As String
        Dim select_sql As String
        Dim viewname As String
        sql = Nothing
        select_sql = Nothing

        'For Oracle
        select_sql = select_sql & "select "
        select_sql = select_sql & "p.dist_id as " & m_pPlanObj.DistrictCaption & ", "

        select_sql = select_sql & m_StatVarsSql

        select_sql = select_sql & " from "
        select_sql = select_sql & m_pPlanObj.CensusAttrTable & " sa, "
        select_sql = select_sql & m_pPlanObj.CensusGeogTable & " sg, "
        select_sql = select_sql & m_pPlanObj.PlanTable & " p"
        select_sql = select_sql & " where "
        select_sql = select_sql & "p.sg_id = sg.sg_id and "
        select_sql = select_sql & "sg.sa_id = sa.sa_id "
        ' Units with a total of 0 or less are left out of the district rows.
        select_sql = select_sql & "and sa.total > 0 "
        select_sql = select_sql & "group by "
        select_sql = select_sql & "p.dist_id "
        ' Use planID for view name
        viewname = "dxstats_" & m_pPlanObj.PlanID

        'For MS Access
        sql = sql & "create view " & viewname & " as " 'For Oracle
        sql = sql & select_sql 'For Both Oracle and MSAccesss

        WriteLog.Write2Log(sql)

        GetStatsViewDDL = sql

    End Function

    Public Function GetUnassignedUnitsReportSql(ByRef VarSetsXmlString As String) As String
        Dim s As String

        s = Nothing
        s = s & "select "
        ' The optimizer hint is written inside a comment, so a database that ignores hints still
        ' reads the statement.
        s = s & "/*+ RULE */ "
        s = s & "sg.geocode as " & "FIPS" & ", "
        ' CInt rounds IdealPop to the nearest integer, with halves going to the even number, and
        ' throws if the value lies outside the Integer range.
        s = s & GetStatVarsSql(VarSetsXmlString, CInt(m_pPlanObj.IdealPop))
        s = s & " from "
        s = s & m_pPlanObj.CensusAttrTable & " sa, "
        s = s & m_pPlanObj.CensusGeogTable & " sg, "
        s = s & m_pPlanObj.PlanTable & " p"
        s = s & " where "
        s = s & "p.sg_id = sg.sg_id and "
        s = s & "sg.sa_id = sa.sa_id and "
        ' dist_id 0 marks units not yet assigned to any district, so this report lists one row per
        ' unassigned geocode.
        s = s & "p.dist_id = 0 "
        s = s & "group by "
        s = s & "sg.geocode "
        s = s & "order by "
        s = s & "sg.geocode "

        WriteLog.Write2Log(s)

        GetUnassignedUnitsReportSql = s

    End Function

    Public Function GetDistrictGeographyReportSql(ByRef VarSetsXmlString As String) As String
        Dim s As String

        s = Nothing
        s = s & "select "
        s = s & "/*+ RULE */ "
        s = s & "sg.geocode as FIPS, "
        s = s & "p.dist_id as " & m_pPlanObj.DistrictCaption & ", "
        s = s & GetStatVarsSql(VarSetsXmlString, CInt(m_pPlanObj.IdealPop))
        s = s & " from "
        s = s & m_pPlanObj.CensusAttrTable & " sa, "
        s = s & m_pPlanObj.CensusGeogTable & " sg, "
        s = s & m_pPlanObj.PlanTable & " p"
        s = s & " where "
        s = s & "p.sg_id = sg.sg_id and "
        s = s & "sg.sa_id = sa.sa_id "
        s = s & "group by "
        ' Grouping by geocode and district gives one row for each pairing.
        s = s & "sg.geocode, p.dist_id "
        s = s & "order by "
        s = s & "sg.geocode "


        WriteLog.Write2Log(s)

        GetDistrictGeographyReportSql = s

    End Function
    'Following method added to move plan properties information to current stats creation.  That information
    'was streamed to each report that used current statistics.  Stat calculations were consolidated in DB
    'sp_8_5_curstats.sql
    Public Function GetCurrentStatsSql() As String
        Dim sqlstr As String, select_field As String
        Dim VarSetString As String
        Dim xmlDom As XmlDocument
        Dim varName As String, GeogTableName As String, GeogKeyFld As String
        Dim SGKeyFld As String

        sqlstr = Nothing

        'Are there attributes at the Census Attr leveL?--yes, then set table and part of the key to attr
        'else set it to geog
        If (m_pPlanObj.CensusGeogType = 1) Then
            GeogTableName = m_pPlanObj.CensusAttrTable
            GeogKeyFld = m_pPlanObj.SAKeyFld
        Else
            GeogTableName = m_pPlanObj.CensusGeogTable
            GeogKeyFld = m_pPlanObj.SGKeyFld
        End If

        SGKeyFld = m_pPlanObj.SGKeyFld

        VarSetString = m_pPlanObj.VarSetsXml
        'create DOM object for VarSetString
        xmlDom = New XmlDocument
        xmlDom.LoadXml(VarSetString)
        'add the fields selected in Custom Reports/Query program to the SQL statement
        sqlstr = sqlstr & "SELECT [" & m_pPlanObj.PlanTable & "].[DIST_ID] AS DIST_ID, "
        sqlstr = sqlstr & "[" & m_pPlanObj.PlanTable & "].[DIST_NAME] AS " & m_pPlanObj.DistrictCaption & ", "

        oNodeList = xmlDom.SelectNodes("vars/var[@status='ON']")

        Dim n As Integer
        ' FROM and GROUP BY follow whether or not any variable is switched ON.
        If oNodeList.Count > 0 Then

            Dim oNode As Object
            For Each oNode In oNodeList
                n = n + 1
                varName = WriteXmlPlan.GetAttributeValue(oNode, "name")
                If Len(varName) > 0 Then
                    select_field = WriteXmlPlan.GetAttributeValue(oNode, "sqlpart")
                    ' n counts every ON node, including those skipped for an empty name. The
                    ' separator therefore depends on the node's position in the list, not on how
                    ' many fields were written.
                    If n = oNodeList.Count Then
                        sqlstr = sqlstr & select_field & " AS " & varName & " "
                    Else
                        sqlstr = sqlstr & select_field & " AS " & varName & ", "
                    End If
                End If
            Next
        End If
        sqlstr = sqlstr.TrimEnd(" "c, ","c) & " "

            ' Universe population filter
            sqlstr = sqlstr & "FROM " & GeogTableName & " INNER JOIN " & _
                m_pPlanObj.PlanTable & " ON [" & m_pPlanObj.PlanTable & "].[" & _
                SGKeyFld & "]=[" & GeogTableName & "].[" & GeogKeyFld & "] where " & _
                m_pPlanObj.UniverseFieldName & " > 0"

            'group by clause
            sqlstr = sqlstr & " GROUP BY " & _
                "[" & m_pPlanObj.PlanTable & "].[DIST_ID], " & _
                "[" & m_pPlanObj.PlanTable & "].[DIST_NAME]; "
        GetCurrentStatsSql = sqlstr
    End Function


    Public Function GetProposedStatsSql() As String
        Dim sqlstr As String, select_field As String
        Dim VarSetString As String
        Dim xmlDom As XmlDocument
        Dim varName As String, CensusGeogTableName As String, CensusGeogKey As String
        Dim SGKeyFld As String

        sqlstr = Nothing

        'Are there attributes at the Census Attr leveL?--yes, then set table and part of the key to attr
        'else set it to geog
        If (m_pPlanObj.CensusGeogType = 1) Then
            CensusGeogTableName = m_pPlanObj.CensusAttrTable
            CensusGeogKey = m_pPlanObj.SAKeyFld
        Else
            CensusGeogTableName = m_pPlanObj.CensusGeogTable
            CensusGeogKey = m_pPlanObj.SGKeyFld
        End If

        SGKeyFld = m_pPlanObj.SGKeyFld

        VarSetString = m_pPlanObj.VarSetsXml
        'create DOM object for VarSetString
        xmlDom = New XmlDocument
        xmlDom.LoadXml(VarSetString)
        'add the fields selected in Custom Reports/Query program to the SQL statement
        sqlstr = sqlstr & "SELECT [" & m_pPlanObj.PlanTable & "].[PROP_ID] AS PROP_ID, "
        sqlstr = sqlstr & "[" & m_pPlanObj.PlanTable & "].[PROP_NAME] AS " & m_pPlanObj.DistrictCaption & ", "

        oNodeList = xmlDom.SelectNodes("vars/var[@status='ON']")

        Dim n As Integer
        If oNodeList.Count > 0 Then

            Dim oNode As Object
            For Each oNode In oNodeList
                n = n + 1
                varName = WriteXmlPlan.GetAttributeValue(oNode, "name")
                If Len(varName) > 0 Then
                    select_field = WriteXmlPlan.GetAttributeValue(oNode, "sqlpart")
                    If n = oNodeList.Count Then
                        sqlstr = sqlstr & select_field & " AS " & varName & " "
                    Else
                        sqlstr = sqlstr & select_field & " AS " & varName & ", "
                    End If
                End If

            Next
        End If
        sqlstr = sqlstr.TrimEnd(" "c, ","c) & " "
            'from clause - add the tables needed for the query
            sqlstr = sqlstr & "FROM " & CensusGeogTableName & " INNER JOIN " & _
                m_pPlanObj.PlanTable & " ON [" & CensusGeogTableName & "].[" & _
                CensusGeogKey & "]=[" & m_pPlanObj.PlanTable & "].[" & _
                SGKeyFld & "] where " & m_pPlanObj.UniverseFieldName & " > 0"

            'group by clause
            sqlstr = sqlstr & " GROUP BY " & _
                "[" & m_pPlanObj.PlanTable & "].[PROP_ID], " & _
                "[" & m_pPlanObj.PlanTable & "].[PROP_NAME]; "
        GetProposedStatsSql = sqlstr
    End Function

    Public Function GetSelectedStatsSql() As String
        Dim sqlstr As String, select_field As String
        Dim xmlDom As XmlDocument
        Dim varName As String, CensusGeogTableName As String, CensusGeogKey As String
        Dim VarSetString As String
        Dim SGKeyFld As String

        sqlstr = Nothing

        'Are there attributes at the Census Attr leveL?--yes, then set table and part of the key to attr
        'else set it to geog
        If (m_pPlanObj.CensusGeogType = 1) Then
            CensusGeogTableName = m_pPlanObj.CensusAttrTable
            CensusGeogKey = m_pPlanObj.SAKeyFld
        Else
            CensusGeogTableName = m_pPlanObj.CensusGeogTable
            CensusGeogKey = m_pPlanObj.SGKeyFld
        End If

        SGKeyFld = m_pPlanObj.SGKeyFld

        VarSetString = m_pPlanObj.VarSetsXml
        'create DOM object for VarSetString
        xmlDom = New XmlDocument
        xmlDom.LoadXml(VarSetString)
        'add the fields selected in Custom Reports/Query program to the SQL statement
        sqlstr = sqlstr & "SELECT [" & m_pPlanObj.PlanTable & "].[PROP_ID] AS PROP_ID, "
        sqlstr = sqlstr & "[" & m_pPlanObj.PlanTable & "].[PROP_NAME] AS " & m_pPlanObj.DistrictCaption & ", "

        oNodeList = xmlDom.SelectNodes("vars/var[@status='ON']")

        Dim n As Integer
        If oNodeList.Count > 0 Then
            Dim oNode As Object
            For Each oNode In oNodeList
                n = n + 1
                varName = WriteXmlPlan.GetAttributeValue(oNode, "name")
                If Len(varName) > 0 Then
                    select_field = WriteXmlPlan.GetAttributeValue(oNode, "sqlpart")
                    If n = oNodeList.Count Then
                        sqlstr = sqlstr & select_field & " AS " & varName & " "
                    Else
                        sqlstr = sqlstr & select_field & " AS " & varName & ", "
                    End If
                End If
            Next
        End If
        sqlstr = sqlstr.TrimEnd(" "c, ","c) & " "
            'from clause - add the tables needed for the query
            sqlstr = sqlstr & "FROM " & _
                "(DX_SelectedFeatures_" & m_pPlanObj.PlanID & " INNER JOIN " & _
                CensusGeogTableName & _
                " ON [DX_SelectedFeatures_" & m_pPlanObj.PlanID & "].[" & _
                SGKeyFld & _
                "]=[" & CensusGeogTableName & "].[" & _
                CensusGeogKey & "]) INNER JOIN " & _
                m_pPlanObj.PlanTable & _
                " ON [" & CensusGeogTableName & "].[" & _
                CensusGeogKey & _
                "]=[" & m_pPlanObj.PlanTable & "].[" & _
                SGKeyFld & "] where " & m_pPlanObj.UniverseFieldName & " > 0"

            'group by clause
            sqlstr = sqlstr & " GROUP BY " & _
                "[" & m_pPlanObj.PlanTable & "].[PROP_ID], " & _
                "[" & m_pPlanObj.PlanTable & "].[PROP_NAME]; "
        GetSelectedStatsSql = sqlstr
    End Function


    Public Function GetDistrictsSql() As String
        Dim sqlstr As String

        sqlstr = Nothing

        'create SQL for querying district IDs
        sqlstr = sqlstr & "select distinct (" & m_pPlanObj.DistrictCaption & ") from ("
        sqlstr = sqlstr & "select  "
        sqlstr = sqlstr & "p.dist_id as " & m_pPlanObj.DistrictCaption & " "
        sqlstr = sqlstr & "from " & m_pPlanObj.PlanTable & " p, " & "DX_SelectedFeatures_" & m_pPlanObj.PlanID & " sf "
        sqlstr = sqlstr & "where p.sg_id = sf.sg_id "
        sqlstr = sqlstr & ")"

        GetDistrictsSql = sqlstr

    End Function


    Public Sub UpdateStatVariables()

        PopulateStatVarsSql()

    End Sub

    Public WriteOnly Property PlanProperties() As esriDistGenPlan.IPlanProperties
        Set(ByVal Value As esriDistGenPlan.IPlanProperties)
            Try
                ' Setting the plan rebuilds the cached variable list at once. Errors are shown in
                ' a message box and not rethrown, so the caller is not told that the set failed.
                m_pPlanObj = Value

                PopulateStatVarsSql()

            Catch ex As Exception
                MsgBox("Error in PlanProperties. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Plan Properties")
            End Try
        End Set

    End Property

    Public Sub PopulateStatVarsSql()

        m_StatVarsSql = GetStatVarsSql(m_pPlanObj.VarSetsXml, CInt(m_pPlanObj.IdealPop))

    End Sub

    Private Function GetStatVarsSql(ByRef VarSetsXmlString As String, ByRef idealpop As Integer) As String
        Dim i As Integer, sVar As String, sAlias As String

        ' On any error, a message is shown and the function returns Nothing.
        On Error GoTo PROC_ERR
        'load string into dom
        If Not VarSetsXmlString Is Nothing And VarSetsXmlString <> "" Then
            oDom.LoadXml(VarSetsXmlString)
            ' .//var matches var elements at any depth, unlike the vars/var path used by the stats
            ' builders.
            oNodeList = oDom.DocumentElement.SelectNodes(".//var[@status='ON']")
            If idealpop = 0 Then
                idealpop = 1
            End If
            'create SQL for querying to return counts for each option in the branch
            GetStatVarsSql = ""
            For i = 0 To oNodeList.Count - 1
                'get the sql expression
                sVar = oNodeList(i).Attributes.GetNamedItem("sqlpart").Value
                'get the alias
                sAlias = oNodeList(i).Attributes.GetNamedItem("name").Value
                'build the query
                If i = oNodeList.Count - 1 Then
                    ' Expressions are lowercased while aliases keep their case; sqlpart
                    ' SUM(SA.TOTAL) with name POP gives " sum(sa.total) as POP".
                    GetStatVarsSql = GetStatVarsSql & " " & LCase(sVar) & " as " & sAlias
                Else
                    GetStatVarsSql = GetStatVarsSql & " " & LCase(sVar) & " as " & sAlias & ","
                End If
            Next
            Exit Function
        Else
            Exit Function

        End If
        Exit Function

PROC_ERR:
        MsgBox("Error in GetStatVarsSql. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Get SQL")
    End Function

#Region "Class Initialize and Terminate"

    Private Sub Class_Initialize_Renamed()
        oDom = New XmlDocument
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        oDom = Nothing
        m_pPlanObj = Nothing

    End Sub

#End Region

End Class
