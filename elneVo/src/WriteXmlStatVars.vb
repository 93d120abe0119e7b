''' <summary>
''' Reads every row of dx_vars and writes each as a var element, with name, type, status,
''' description and sqlpart attributes, inside a varsets element in xmlstats.xml, then reads the
''' file back and returns it as one string. The output is an indented fragment starting at 12
''' spaces, not a whole document. GetAttributeString uses the module field q, set at the start of
''' WriteXmlStatsNode.
''' </summary>
Module WriteXmlStatVars
    Private dt As DataTable
    Private q As String

    Public Function WriteXmlStatsNode() As String
        q = """"
        Dim pFile As String = g_LogHome & "\" & "xmlstats.xml"
        Dim FileNum As Short = FreeFile()
        FileOpen(FileNum, pFile, OpenMode.Output)
        Dim sSQL As String
        Dim var As String
        Dim sFields As String = Nothing
        sFields = sFields & "dxvar,"
        sFields = sFields & "type,"
        sFields = sFields & "status,"
        sFields = sFields & "description,"
        sFields = sFields & "sqlpart"

        sSQL = "select " & sFields & " from dx_vars"
        g_conDxData.Connect()
        dt = g_conDxData.ExecuteSql(sSQL)

        PrintLine(FileNum, SPC(12), "<varsets>")
        For i As Integer = 0 To dt.Rows.Count - 1
            var = dt.Rows(i).Item("dxvar")
            ' Each attribute is printed on its own line between "<var " and "></var>", so one
            ' element spans seven lines.
            PrintLine(FileNum, SPC(18), "<var ")
            PrintLine(FileNum, SPC(21), GetAttributeString("name", var))
            PrintLine(FileNum, SPC(21), GetAttributeString("type", dt.Rows(i).Item("type")))
            PrintLine(FileNum, SPC(21), GetAttributeString("status", dt.Rows(i).Item("status")))
            PrintLine(FileNum, SPC(21), GetAttributeString("description", dt.Rows(i).Item("Description")))
            PrintLine(FileNum, SPC(21), GetAttributeString("sqlpart", dt.Rows(i).Item("sqlpart")))

            PrintLine(FileNum, SPC(18), "></var>")
        Next i
        PrintLine(FileNum)
        PrintLine(FileNum, SPC(12), "</varsets>")
        PrintLine(FileNum)

        FileClose(FileNum)
        dt = Nothing
        g_conDxData.Disconnect()

        Dim rline As String = Nothing
        Dim outstring As String = Nothing
        'Then finally, readback the file any string it into a single string
        FileNum = FreeFile()
        FileOpen(FileNum, pFile, OpenMode.Input)
        ' Reading the first line before the loop puts CRLF only between lines, never after the
        ' last one.
        rline = LineInput(FileNum)
        outstring = outstring & rline
        Do Until EOF(FileNum)
            rline = LineInput(FileNum)
            outstring = outstring & Chr(13) & Chr(10) & rline
        Loop
        FileClose(FileNum)
        Return outstring
    End Function

    Private Function GetAttributeString(ByRef key As String, ByRef val As String) As String
        Return key & "=" & q & System.Security.SecurityElement.Escape(val) & q
    End Function
End Module
