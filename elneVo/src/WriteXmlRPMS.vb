' Builds an XML tree of plans from the plan database, writes it to rpmstree.xml in the folder
' given by the caller, and returns the file's text. WriteXmlTree opens the output file and writes
' the rpms root. It then calls WriteRecentPlansXmlNode to emit a recent_plans folder for the
' current user, and after that nests each plan whose status is not 'A' under state, plan_type and
' plan_group folders. Both routines write through the module's shared file number f and data table
' dt. They build attributes with GetAttributeString, which needs q to have been set by
' WriteXmlTree first. The finished file is closed, read back whole and returned.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.xml
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Collections.Generic
Module WriteXmlRPMS

    ''' <summary>
    ''' Holds each query's result; WriteRecentPlansXmlNode fills and clears it before WriteXmlTree
    ''' reuses it for the plan listing.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Double-quote character that wraps attribute values; it is empty until WriteXmlTree assigns
    ''' it, so GetAttributeString and the recent-plans writer depend on that assignment having run.
    ''' </summary>
    Dim q As String
    ''' <summary>
    ''' File number of the open output file, shared so WriteRecentPlansXmlNode prints into the same
    ''' file; it is reused later to read the file back.
    ''' </summary>
    Dim f As Short
    Dim strQuote As String

    ''' <summary>
    ''' Returns the written file's full text as an Object holding a string; BaseName is a folder,
    ''' and the file name is appended after a backslash.
    ''' </summary>
    Public Function WriteXmlTree(ByRef BaseName As String) As Object

        strQuote = """"
        q = """"


        ' Formatted time of day, written into the root element's time attribute.
        Dim tm As String = VB6.Format(TimeOfDay, "c")

        ' The connection stays open across both queries and is closed only after all rows are
        ' written.
        g_conDxData.Connect()

        '    '   special case to handle the beginning of the plan group, plan type, and state fodlers.

        Dim strSQL As String
        Dim row As Integer

        Dim state As String
        Dim plantype As String
        Dim plantypename As String
        Dim plangroupname As String
        Dim plan_id As String
        Dim plan_name As String
        Dim geog As String
        Dim stats As String
        Dim plan_type As String
        Dim org As String
        Dim href As String
        Dim Status As String
        Dim statename As String

        Dim fileName As String
        Dim strOut As String
        Dim state_code As String

        href = Nothing

        fileName = BaseName & "\rpmstree.xml"

        ' Get a free file number and output the file
        f = FreeFile()

        ' OpenMode.Output creates the file or truncates an existing one, so each run replaces the
        ' previous tree.
        FileOpen(f, fileName, OpenMode.Output)


        '    '   write the opening xml tags for the rpms
        '    '   node portion of the xml tree

        Dim state_attr As String
        Dim type_attr As String
        Dim group_attr As String

        state_attr = GetAttributeString("rootname", "Plan Database")
        state_attr = state_attr & GetAttributeString(" server", g_ServerName)
        state_attr = state_attr & GetAttributeString(" time", tm)

        ' Keys after the first carry a leading space so that concatenated attributes stay
        ' separated.
        PrintLine(f, "<rpms " & state_attr & ">")
        PrintLine(f)

        ' Must run after the root tag is written and before the listing query: it writes
        ' recent_plans as the root's first child and overwrites dt.
        Call WriteRecentPlansXmlNode()

        Dim qryFlds As String

        qryFlds = Nothing
        qryFlds = qryFlds & "plan_id,"
        qryFlds = qryFlds & "state,"
        qryFlds = qryFlds & "plan_type,"
        qryFlds = qryFlds & "plan_type_name,"
        qryFlds = qryFlds & "plan_group_name,"
        qryFlds = qryFlds & "plan_name,"
        qryFlds = qryFlds & "state_name,"
        qryFlds = qryFlds & "status"

        ' Plans with status 'A' are left out, as they are in the recent-plans query.
        strSQL = "select " & qryFlds & " from Plan_Listing where status <> 'A' order by state, plan_type, plan_group_name"

        dt = g_conDxData.ExecuteSql(strSQL)

        ' Seeds the current-folder trackers from the first row, so at least one row is required;
        ' Rows(0) on an empty table throws.
        state = dt.Rows(0)("state")
        plantype = dt.Rows(0)("plan_type")
        plangroupname = dt.Rows(0)("plan_group_name")


        statename = GetAttributeString("postal_code", state)
        statename = statename & GetAttributeString(" name", dt.Rows(0)("state_name"))

        plantypename = GetAttributeString(" type", plantype)
        plantypename = plantypename & GetAttributeString(" name", dt.Rows(0)("plan_type_name"))

        group_attr = GetAttributeString(" type", plantype)
        group_attr = group_attr & GetAttributeString(" name", dt.Rows(0)("plan_group_name"))

        '    '    write the opening portion of the RPMS tree
        '    '   opening tags for state, plan_type, plan_group
        '   I look at the first record and extract the values of state plantype and plangroup 
        '    note that I do not add any plan nodes - just the three folders needed from the first record

        PrintLine(f, SPC(3), "<state " & statename & "> ")
        PrintLine(f, SPC(6), "<plan_type " & plantypename & "> ")
        ' Folder levels are indented 3, 6 and 9 spaces, and plans go at 12.
        PrintLine(f, SPC(9), "<plan_group " & group_attr & "> ")

        ' Each folder closes and reopens whenever its value differs from the previous row, so the
        ' query orders the rows by state, plan type and group to bring each folder's rows together.
        For row = 0 To dt.Rows.Count - 1

            ' Column values come back as objects and are converted to strings implicitly under
            ' Option Strict Off.
            state_code = dt.Rows(row)("state")
            plan_type = dt.Rows(row)("plan_type")
            org = dt.Rows(row)("plan_group_name")
            plan_id = dt.Rows(row)("plan_id")
            plan_name = dt.Rows(row)("plan_name")
            plan_type = dt.Rows(row)("plan_type")
            Status = dt.Rows(row)("status")

            ' A new state closes all three open folders and reopens them; plantype and
            ' plangroupname are also updated here, so the plan-type and group checks below compare
            ' equal and do not close the same folders a second time.
            If StrComp(state, state_code, CompareMethod.Text) <> 0 Then

                state = state_code
                plantype = plan_type
                plangroupname = org

                PrintLine(f, SPC(9), "</plan_group>")
                PrintLine(f, SPC(6), "</plan_type>")
                PrintLine(f, SPC(3), "</state>")
                PrintLine(f)

                ''   now print the start of the next tree
                ''   the values most likely have changed
                statename = GetAttributeString("postal_code", state)
                statename = statename & GetAttributeString(" name", dt.Rows(row)("state_name"))
                statename = statename & GetAttributeString(" nodetype", "folder")


                type_attr = GetAttributeString(" type", plantype)
                type_attr = type_attr & GetAttributeString(" name", dt.Rows(row)("plan_type_name"))
                type_attr = type_attr & GetAttributeString(" nodetype", "folder")

                group_attr = GetAttributeString(" type", plantype)
                group_attr = group_attr & GetAttributeString(" name", dt.Rows(row)("plan_group_name"))
                group_attr = group_attr & GetAttributeString(" nodetype", "folder")

                PrintLine(f, SPC(3), "<state " & statename & "> ")
                PrintLine(f, SPC(6), "<plan_type " & type_attr & "> ")
                PrintLine(f, SPC(9), "<plan_group " & group_attr & "> ")

            End If

            ' A new plan type within the same state closes the group and type and reopens both;
            ' updating plangroupname stops the group check from firing as well.
            If StrComp(plantype, plan_type, CompareMethod.Text) <> 0 Then
                plantype = plan_type
                plangroupname = org

                PrintLine(f, SPC(9), "</plan_group>")
                PrintLine(f, SPC(6), "</plan_type>")
                PrintLine(f)

                type_attr = GetAttributeString(" type", plantype)
                type_attr = type_attr & GetAttributeString(" name", dt.Rows(row)("plan_type_name"))
                type_attr = type_attr & GetAttributeString(" nodetype", "folder")

                group_attr = GetAttributeString(" type", plantype)
                group_attr = group_attr & GetAttributeString(" name", dt.Rows(row)("plan_group_name"))
                group_attr = group_attr & GetAttributeString(" nodetype", "folder")

                PrintLine(f, SPC(6), "<plan_type " & type_attr & "> ")
                PrintLine(f, SPC(9), "<plan_group " & group_attr & "> ")

            End If

            ' Only the group changed. Trace for rows (CA,X,G1), (CA,X,G2), (NY,Y,G3): row 0
            ' matches the seeded folders; row 1 trips only this check and swaps G1 for G2; row 2
            ' trips the state check, which reopens NY, Y and G3.
            If StrComp(plangroupname, org, CompareMethod.Text) <> 0 Then
                plangroupname = org
                PrintLine(f, SPC(9), "</plan_group>")
                PrintLine(f)

                group_attr = GetAttributeString(" type", plantype)
                group_attr = group_attr & GetAttributeString(" name", dt.Rows(row)("plan_group_name"))
                group_attr = group_attr & GetAttributeString(" nodetype", "folder")

                PrintLine(f, SPC(9), "<plan_group " & group_attr & "> ")

            End If
            Dim strFullPath As String
            strFullPath = System.IO.Path.Combine(g_PlanHome, plan_name)

            ' Per-plan table names built from the id; for example, plan_id 42 gives
            ' DXDATA.DXGEOG_42 and DXDATA.DXSTATS_42.
            geog = "DXDATA.DXGEOG_" & plan_id
            stats = "DXDATA.DXSTATS_" & plan_id

            ' Only name and nodetype go through GetAttributeString's escaping; id, status, type
            ' and the table names are quoted as they are. href is Nothing, so it becomes href="".
            state_attr = "id=" & q & plan_id & q
            state_attr = state_attr & GetAttributeString(" name", plan_name)
            state_attr = state_attr & " status=" & q & Status & q
            state_attr = state_attr & " type=" & q & plantype & q
            state_attr = state_attr & " pgeog=" & q & geog & q
            state_attr = state_attr & " pstats=" & q & stats & q
            state_attr = state_attr & GetAttributeString(" nodetype", "plan")
            state_attr = state_attr & " href=" & q & href & q

            ' Each plan is written as an element with separate open and close tags and no content.
            PrintLine(f, SPC(12), "<plan " & state_attr & "> </plan>")

        Next row
        ' After the loop, the last row's three folders are still open, so they are closed here
        ' before the root.
        PrintLine(f, SPC(9), "</plan_group>")
        PrintLine(f, SPC(6), "</plan_type>")
        PrintLine(f, SPC(3), "</state>")

        PrintLine(f, "</rpms>")
        PrintLine(f)

        FileClose(f)
        dt = Nothing


        ' Disconnecting after both queries matches the single Connect at the start.
        g_conDxData.Disconnect()

        '    '   this used to just write out the text - but since the file and string were large
        '    '   we now just get the file contents
        f = FreeFile()

        FileOpen(f, fileName, OpenMode.Input)

        ' LOF returns the file length, so InputString reads the entire file in one call.
        strOut = InputString(f, LOF(f))
        FileClose(f)

        WriteXmlTree = strOut

    End Function

    ''' <summary>
    ''' Writes a recent_plans folder listing up to ten distinct plan names the current user most
    ''' recently modified or created. It needs f open for output and q already set.
    ''' </summary>
    Private Sub WriteRecentPlansXmlNode()

        Dim plan_id As String
        Dim plan_name As String
        Dim geog As String
        Dim stats As String
        Dim plan_type As String
        Dim href As String
        Dim postal_code As String
        Dim Status As String
        Dim state_attr As String
        Dim dict As Dictionary(Of String, String)
        Dim counter As Short
        Dim strSQL As String
        Dim row As Integer

        href = Nothing

        ' Doubles single quotes so the name can sit inside an SQL string literal; for example,
        ' O'Neil becomes O''Neil.
        Dim userName As String = Replace(g_UserName, "'", "''")

        ' Each plan contributes one row per date column, so it can appear twice. Union drops
        ' identical rows, so a plan whose two dates match appears once. Null dates are filtered
        ' out, and the rest are sorted newest first.
        strSQL = "select plan_id,plan_name,plan_type,plan_status,state_code,last_accessed from ( "
        strSQL = strSQL & "select plan_id,plan_name,plan_type,plan_status,state_code,date_modified as last_accessed "
        strSQL = strSQL & "from plan_data "
        strSQL = strSQL & "where username = '" & userName & "' and plan_status <> 'A'"
        strSQL = strSQL & "union select plan_id,plan_name,plan_type,plan_status,state_code,date_created as last_accessed "
        strSQL = strSQL & "from plan_data "
        strSQL = strSQL & "where username = '" & userName & "' and plan_status <> 'A' ) "
        strSQL = strSQL & "where last_accessed Is not Null "
        strSQL = strSQL & "order by last_accessed desc "

        dt = g_conDxData.ExecuteSql(strSQL)
        Dim recent_attr As String

        recent_attr = GetAttributeString("name", "10 Recently Accessed Plans")
        recent_attr = recent_attr & GetAttributeString(" nodetype", "folder")
        PrintLine(f, SPC(3), "<recent_plans " & recent_attr & "> ")

        ' Keyed by plan name; the first and therefore most recent row for a name is written, and
        ' later rows with that name are skipped.
        dict = New Dictionary(Of String, String)
        counter = 0
        For row = 0 To dt.Rows.Count - 1

            plan_id = dt.Rows(row)("plan_id")
            plan_name = dt.Rows(row)("plan_name")
            plan_type = dt.Rows(row)("plan_type")
            Status = dt.Rows(row)("plan_status") ' more for debugging
            postal_code = dt.Rows(row)("state_code")

            '' don't want the same plan name twice in a list - assumes same name is probably the same plan - could also compare id
            If (Not dict.ContainsKey(plan_name)) Then

                ' Counts distinct names only. The eleventh new name exits the loop before it is
                ' written; for example, names A, B, A, C give counter values 1, 2, skip, 3.
                counter += 1

                If (counter > 10) Then
                    Exit For
                End If

                dict.Add(plan_name, plan_id)


                geog = "DXDATA.DXGEOG_" & plan_id
                stats = "DXDATA.DXSTATS_" & plan_id

                state_attr = "id=" & q & plan_id & q
                state_attr = state_attr & GetAttributeString(" name", plan_name)
                state_attr = state_attr & " status=" & q & Status & q
                state_attr = state_attr & " type=" & q & plan_type & q
                state_attr = state_attr & " pgeog=" & q & geog & q
                ' Recent entries carry postal_code because they are not nested inside a state
                ' folder.
                state_attr = state_attr & " postal_code=" & q & postal_code & q
                state_attr = state_attr & " pstats=" & q & stats & q

                state_attr = state_attr & GetAttributeString(" nodetype", "plan")
                state_attr = state_attr & " href=" & q & href & q


                PrintLine(f, SPC(6), "<plan " & state_attr & "> </plan>")

            End If
        Next

        PrintLine(f, SPC(3), "</recent_plans>")

        dt = Nothing

    End Sub


    ''' <summary>
    ''' Builds key="value", passing the value through SecurityElement.Escape, which turns &lt;,
    ''' &gt;, &amp;, " and ' into entities; for example, key " name" with value A&amp;B gives
    ''' name="A&amp;amp;B" with a leading space.
    ''' </summary>
    Private Function GetAttributeString(ByRef key As String, ByRef val As String) As String
        GetAttributeString = key & "=" & q & System.Security.SecurityElement.Escape(val) & q

    End Function


End Module
