' Runs one query over the SAG listing and writes the rows as nested year, state, sg and sa XML
' elements to sag.xml in the log folder, then reads the whole file back and returns it as a
' string. Nesting comes from a single pass over rows sorted by year, state and sg name: the loop
' keeps the current group values and closes and reopens elements whenever a row's value differs.
' The module fields q and dt are shared with GetAttributeString, so q must be set before any
' attribute is built.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module WriteXmlSAG
    Private dt As DataTable
    Private q As String

    Public Function WriteSagXML() As String

        ' Attribute values are wrapped in this double-quote character by GetAttributeString.
        q = """"
        Dim pFile As String = g_LogHome & "\" & "sag.xml"
        Dim FileNum As Short = FreeFile()
        FileOpen(FileNum, pFile, OpenMode.Output)
        Try
        ' The formatted time of day goes into the root element's time attribute.
        Dim strTime As String = VB6.Format(TimeOfDay, "c")
        Dim sSQL As String

        Dim sFields As String = Nothing
        sFields = sFields & "sg_name_id"
        sFields = sFields & ",sa_name_id"
        sFields = sFields & ",sag_total"
        sFields = sFields & ",sg_year"
        sFields = sFields & ",sg_state"
        sFields = sFields & ",state_name"
        sFields = sFields & ",sg_name"
        sFields = sFields & ",sg_type"
        sFields = sFields & ",sum_level"
        sFields = sFields & ",sa_name"

        ' The sort order is what makes the group-change checks below work, because rows of one
        ' year, state and sg must sit next to each other.
        sSQL = "select " & sFields & " from dxdata.dx_sag_listing order by sg_year, sg_state, sg_name"
        g_conDxData.Connect()
        dt = g_conDxData.ExecuteSql(sSQL)

        PrintLine(FileNum, "<dxsag server=" & q & g_ServerName & q & " time=" & q & strTime & q & ">")

        ' With no rows, only an empty root element is written.
        If dt.Rows.Count > 0 Then
        'first year, state, sg
        Dim iyear As String = dt.Rows(0).Item("sg_year")
        ' Seeding the current group from the first row means the loop's first pass finds no change
        ' and writes no extra closing tags.
        Dim istate As String = dt.Rows(0).Item("sg_state")
        Dim isg As String = dt.Rows(0).Item("sg_name")

        Dim year_line As String
        Dim state_line As String
        Dim sg_line As String
        Dim sa_line As String
        'do 'year'
        Dim key1 As String = "year"
        Dim val1 As String = iyear
        year_line = GetAttributeString(key1, val1)
        'do 'state'
        key1 = "state_code"
        val1 = istate
        state_line = GetAttributeString(key1, val1)
        state_line = state_line & " " & GetAttributeString("state_name", dt.Rows(0).Item("state_name"))

        'do 'sg'
        sg_line = GetAttributeString("id", dt.Rows(0).Item("sg_name_id"))
        sg_line = sg_line & " " & GetAttributeString("type", dt.Rows(0).Item("sg_type"))
        sg_line = sg_line & " " & GetAttributeString("level", dt.Rows(0).Item("sum_level"))
        sg_line = sg_line & " " & GetAttributeString("name", isg)

        ' Indentation of 3, 6, 9 and 12 spaces follows the nesting depth; the first group is
        ' opened here, before the loop.
        PrintLine(FileNum, SPC(3), "<year " & year_line & ">")
        PrintLine(FileNum, SPC(6), "<state " & state_line & ">")
        PrintLine(FileNum, SPC(9), "<sg " & sg_line & ">")

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim year As String = dt.Rows(i).Item("sg_year")
            Dim state As String = dt.Rows(i).Item("sg_state")
            Dim sg As String = dt.Rows(i).Item("sg_name")


            ' A year change closes all three open elements and reopens them from row i; resetting
            ' istate and isg keeps the two checks below from closing again. Example: rows
            ' (2020,CA,A) then (2021,CA,A) open one new year, state and sg at row 1, and nothing
            ' more.
            If StrComp(iyear, year, vbTextCompare) <> 0 Then
                iyear = year
                istate = state
                isg = sg
                PrintLine(FileNum, SPC(9), "</" & "sg" & ">")
                PrintLine(FileNum, SPC(6), "</" & "state" & ">")
                PrintLine(FileNum, SPC(3), "</" & "year" & ">")
                'do 'year'
                key1 = "year"
                val1 = iyear
                year_line = GetAttributeString(key1, val1)

                'do 'state'
                key1 = "state_code"
                val1 = istate
                state_line = GetAttributeString(key1, val1)
                state_line = state_line & " " & GetAttributeString("state_name", dt.Rows(i).Item("state_name"))

                'do 'sg'
                sg_line = GetAttributeString("id", dt.Rows(i).Item("sg_name_id"))
                sg_line = sg_line & " " & GetAttributeString("type", dt.Rows(i).Item("sg_type"))
                sg_line = sg_line & " " & GetAttributeString("level", dt.Rows(i).Item("sum_level"))
                sg_line = sg_line & " " & GetAttributeString("name", isg)

                PrintLine(FileNum, SPC(3), "<year " & year_line & ">")
                PrintLine(FileNum, SPC(6), "<state " & state_line & ">")
                PrintLine(FileNum, SPC(9), "<sg " & sg_line & ">")
            End If
            ' A state change within the same year closes and reopens only sg and state, and resets
            ' isg so the sg check below stays quiet.
            If StrComp(istate, state, vbTextCompare) <> 0 Then
                istate = state
                isg = sg
                PrintLine(FileNum, SPC(9), "</" & "sg" & ">")
                PrintLine(FileNum, SPC(6), "</" & "state" & ">")
                key1 = "state_code"
                val1 = istate
                state_line = GetAttributeString(key1, val1)
                state_line = state_line & " " & GetAttributeString("state_name", dt.Rows(i).Item("state_name"))

                'do 'sg'
                sg_line = GetAttributeString("id", dt.Rows(i).Item("sg_name_id"))
                sg_line = sg_line & " " & GetAttributeString("type", dt.Rows(i).Item("sg_type"))
                sg_line = sg_line & " " & GetAttributeString("level", dt.Rows(i).Item("sum_level"))
                sg_line = sg_line & " " & GetAttributeString("name", isg)

                PrintLine(FileNum, SPC(6), "<state " & state_line & ">")
                PrintLine(FileNum, SPC(9), "<sg " & sg_line & ">")
            End If
            ' vbTextCompare treats values that differ only in letter case as the same group.
            If StrComp(isg, sg, vbTextCompare) <> 0 Then
                isg = sg
                PrintLine(FileNum, SPC(9), "</" & "sg" & ">")
                sg_line = GetAttributeString("id", dt.Rows(i).Item("sg_name_id"))
                sg_line = sg_line & " " & GetAttributeString("type", dt.Rows(i).Item("sg_type"))
                sg_line = sg_line & " " & GetAttributeString("level", dt.Rows(i).Item("sum_level"))
                sg_line = sg_line & " " & GetAttributeString("name", isg)
                PrintLine(FileNum, SPC(9), "<sg " & sg_line & ">")
            End If

            ' Each row becomes one sa element, written after any group change so it lands inside
            ' the current sg.
            sa_line = GetAttributeString("id", dt.Rows(i).Item("sa_name_id"))
            sa_line = sa_line & " " & GetAttributeString("name", dt.Rows(i).Item("sa_name"))

            sa_line = sa_line & " " & GetAttributeString("total", dt.Rows(i).Item("sag_total"))
            PrintLine(FileNum, SPC(12), "<" & "sa " & sa_line & ">" & " </" & "sa" & ">")
        Next i

        ' These close the last group opened, which always exists here because there was at least
        ' one row.
        PrintLine(FileNum, SPC(9), "</" & "sg" & ">")
        PrintLine(FileNum, SPC(6), "</" & "state" & ">")
        PrintLine(FileNum, SPC(3), "</" & "year" & ">")
        End If
        PrintLine(FileNum, "</dxsag>")
        PrintLine(FileNum)
        Finally
        ' Runs even when the query or a write throws, so the file handle and connection are
        ' released; the error still propagates and the readback below is skipped.
        FileClose(FileNum)
        dt = Nothing
        g_conDxData.Disconnect()
        End Try

        'Then finally, readback the file any string it into a single string
        FileNum = FreeFile()
        FileOpen(FileNum, pFile, OpenMode.Input)
        ' LOF gives the file length, so the whole file is read as one string.
        Dim outstring As String = InputString(FileNum, CInt(LOF(FileNum)))
        FileClose(FileNum)
        Return outstring

    End Function

    ''' <summary>
    ''' Escape replaces XML special characters in the value so it can sit inside the quoted
    ''' attribute; the row items passed in are converted to String on the call.
    ''' </summary>
    Private Function GetAttributeString(ByRef key As String, ByRef val As String) As String
        Return key & "=" & q & System.Security.SecurityElement.Escape(val) & q
    End Function
End Module
