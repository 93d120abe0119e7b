' Builds an XML listing of the dxdata.edms_listing rows, writes it to edms.xml under g_LogHome,
' then reads the file back and returns its text. Rows arrive sorted by state_code and edms_type,
' so a single pass can group layers into state elements holding category elements. It closes and
' opens tags whenever the state or type changes. GetAttributeString formats escaped key="value"
' pairs using the quote held in q, so WriteEdmsXML must set q first.
Imports Microsoft.VisualBasic.Compatibility

Module WriteXmlEDMS
  Dim dt As Data.DataTable
  Dim q As String

  Function WriteEdmsXML() As String
    q = Chr(34)
    Dim p As String = g_LogHome & "\edms.xml"
    Dim f As Short
    f = FreeFile()
    FileOpen(f, p, OpenMode.Output)
    Try

    Dim t As String = VB6.Format(TimeOfDay, "c")

    Dim sSQL As String
    Dim sFields As String = Nothing
    sFields = sFields & "state_code"
    sFields = sFields & ",edms_id"
    sFields = sFields & ",edms_name"
    sFields = sFields & ",edms_type"
    sFields = sFields & ",edms_category"
    sFields = sFields & ",owner"
    sFields = sFields & ",table_name"
    sFields = sFields & ",state_name"

    sSQL = "select " & sFields & " from dxdata.edms_listing order by state_code, edms_type"
    g_conDxData.Connect()
    dt = g_conDxData.ExecuteSql(sSQL)

    'Print the stuff that comes before the state element etc
    PrintLine(f, "<edms server=" & q & g_ServerName & q & " time=" & q & t & q & " rootname=" & q & "DxData Layers" & q & ">")

    ' With an empty result, only the root element and its closing tag are written.
    If dt.Rows.Count > 0 Then
    'Initialize the loop and write out the first state, category and layers (if they exist)
    Dim currState As String = dt.Rows(0)("state_code")
    Dim currType As String = dt.Rows(0)("edms_type")
    Dim sTypeAttr As String
    Dim category As String
    Dim layer As String
    Dim w As String

    w = GetAttributeString("state_code", currState) & " " & GetAttributeString("name", dt.Rows(0)("state_name"))

    sTypeAttr = GetAttributeString("type", dt.Rows(0)("edms_type"))
    category = sTypeAttr & " " & GetAttributeString("name", dt.Rows(0)("edms_category"))

    PrintLine(f, SPC(3), "<state " & w & ">")
    PrintLine(f, SPC(6), "<category " & category & ">")

    'Loop through the rest of the result set
    Dim I As Integer
    Dim st As String
    Dim ty As String
    Dim sch As String
    Dim ed As String
    ' The loop restarts at row 0, whose state and type already match currState and currType, so
    ' its layer lands in the tags just opened.
    For I = 0 To dt.Rows.Count - 1
      st = dt.Rows(I)("state_code")
      ty = dt.Rows(I)("edms_type")
      If StrComp(currState, st, CompareMethod.Text) <> 0 Then
        ' State Change  
        currState = st
        currType = ty
        PrintLine(f, SPC(6), "</category>")
        PrintLine(f, SPC(3), "</state>")
        PrintLine(f)

        w = GetAttributeString("state_code", currState) & " " & GetAttributeString("name", dt.Rows(I)("state_name"))

        sTypeAttr = GetAttributeString("type", dt.Rows(I)("edms_type"))
        category = sTypeAttr & " " & GetAttributeString("name", dt.Rows(I)("edms_category"))

        PrintLine(f, SPC(3), "<state " & w & ">")
        PrintLine(f, SPC(6), "<category " & category & ">")
      End If

      ' A state change resets currType to ty, so this block then does nothing. For rows
      ' (AK,A),(AK,B),(AL,B), the second row closes only the category, and the third closes and
      ' reopens both category and state.
      If StrComp(currType, ty, CompareMethod.Text) <> 0 Then
        'Category Change  
        currType = ty
        PrintLine(f, SPC(6), "</category>")
        PrintLine(f)
        sTypeAttr = GetAttributeString("type", dt.Rows(I)("edms_type"))
        category = sTypeAttr & " " & GetAttributeString("name", dt.Rows(I)("edms_category"))
        PrintLine(f, SPC(6), "<category " & category & ">")
      End If

      sch = dt.Rows(I)("Owner") & "." & dt.Rows(I)("table_name")
      ed = GetAttributeString("id", dt.Rows(I)("edms_id")) & " " & GetAttributeString("name", dt.Rows(I)("edms_name"))
      layer = ed & " " & GetAttributeString("fclass", sch)

      PrintLine(f, SPC(9), "<layer " & layer & "> </layer>")

    Next
    PrintLine(f, SPC(6), "</category>")
    PrintLine(f, SPC(3), "</state>")
    End If
    PrintLine(f, "</edms>")
    PrintLine(f)
    Finally
      ' Runs even if the query fails, so the file is closed and the connection dropped. The error
      ' still propagates and skips the read-back below.
      FileClose(f)
      dt = Nothing
      g_conDxData.Disconnect()
    End Try

    Dim r As String = Nothing
    f = FreeFile()
    FileOpen(f, p, OpenMode.Input)
    Dim s As String
    ' The first line is read outside the loop so that vbCrLf goes only between lines, never before
    ' the first.
    s = LineInput(f)
    r = r & s
    Do Until EOF(f)
      s = LineInput(f)
      r = r & vbCrLf & s
    Loop
    FileClose(f)
    WriteEdmsXML = r
  End Function

  Private Function GetAttributeString(ByRef key As String, ByRef val As String) As String
    GetAttributeString = key & "=" & q & System.Security.SecurityElement.Escape(val) & q
  End Function
End Module
