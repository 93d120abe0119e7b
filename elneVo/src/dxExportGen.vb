' Writes a plan's district assignments from its plan workspace to a comma-separated text file.
' WriteExportFile reads the plan name, district count and SG column from the Jet database, gets a
' target file name from frmPlanExport, then writes the district count, the SG column name and one
' "key,district" line for each row of DX_PLAN_<id>. dxImportGen reads the same layout back.
Imports System.IO
Imports System.Data.OleDb
Imports System.Windows.Forms

<System.Runtime.InteropServices.ProgId("dxExportGen_NET.dxExportGen")> _
Public Class dxExportGen
    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\dxExportGen.cls"

    ''' <summary>
    ''' Returns True only after the whole file is written; a cancelled dialog, rejected name or
    ''' declined overwrite leaves it False.
    ''' </summary>
    Public Function WriteExportFile(ByVal sPlanWS As String, ByVal nPlan_ID As Integer) As Boolean
        On Error GoTo ErrHandler

        WriteExportFile = False 'Assume failure

        Dim Conn As OleDbConnection
        Dim dt As DataTable
        Dim sPlanName As String = Nothing
        Dim sSQL As String
        Dim sSGColname As String = Nothing
        Dim nNumDistricts As Integer
        Dim sFileName As String = Nothing
        Dim sDelimiter As String
        Dim nFileUnit As Short
        Dim sDistID As String
        Dim nPropID As Integer

        Dim sPrelimDistFileGen As String = ""
        Dim sTableName As String


        Conn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & sPlanWS)
        Conn.Open()

        sSQL = "select DX_PLAN_DATA.PLAN_NAME, DX_PLAN_DATA.NUMBER_DIST, DX_SG.SG_COLNAME "
        sSQL = sSQL & "from DX_PLAN_DATA INNER JOIN DX_SG ON DX_PLAN_DATA.SG_NAME_ID = DX_SG.SG_NAME_ID"
        sSQL = sSQL & " where DX_PLAN_DATA.PLAN_ID = " & nPlan_ID
        dt = New DataTable
        Dim da As New OleDbDataAdapter(sSQL, Conn)
        da.Fill(dt)
        Conn.Close()
        ' If the plan id matches no row, the count stays 0 and the column and plan names stay
        ' Nothing.
        If dt.Rows.Count <> 0 Then
            sSGColname = dt.Rows(0).Item("SG_COLNAME")
            nNumDistricts = dt.Rows(0).Item("NUMBER_DIST")
            sPlanName = dt.Rows(0).Item("plan_name")
        End If

        If sPrelimDistFileGen = "" Then
            Dim frm As New frmPlanExport()
            sFileName = frm.GetPlanExportFileGen(sPlanName)
            If sFileName = "" Then
                'Ok button was probably pressed without choosing an input file.
                Exit Function
            End If

            Dim sPath As String
            Dim sFName As String
            sPath = Path.GetDirectoryName(sFileName)
            If Not Directory.Exists(sPath) Then
                MsgBox("Invalid filename: " & sFileName & ".", MsgBoxStyle.Information, "Export Plan")
                Exit Function
            End If
            sFName = Path.GetFileName(sFileName)
            ' A name whose first character is a dot is rejected; e.g. ".csv" splits into an empty
            ' part and "csv".
            If InStr(sFName, ".") > 0 Then
                Dim sLen = Split(sFName, ".")
                If Len(sLen(0)) = 0 Then '"." was the first character
                    MsgBox("Invalid filename: " & sFileName & ".", MsgBoxStyle.Information, "Export Plan")
                    Exit Function
                End If
            End If

        End If

        If File.Exists(sFileName) Then
            If MsgBox("Export file " & sFileName & " already exists. Overwrite?", MsgBoxStyle.YesNo, "Plan Export") = MsgBoxResult.Yes Then
                File.Delete(sFileName)
            Else
                Exit Function  'Cancel plan export
            End If
        End If

        sDelimiter = ","
        nFileUnit = FreeFile()
        FileOpen(nFileUnit, sFileName, OpenMode.Output)
        ' The first two lines form a header: the district count, then the SG key column name that
        ' is also used below to read each row.
        PrintLine(nFileUnit, nNumDistricts)
        PrintLine(nFileUnit, sSGColname)

        dt = New DataTable
        sTableName = "DX_PLAN_" & nPlan_ID
        sSQL = "select * from " & sTableName
        ' The connection was closed after the first query; Fill opens it again for this read and
        ' closes it afterwards.
        Dim da1 As New OleDbDataAdapter(sSQL, Conn)
        da1.Fill(dt)


        Dim i As Integer

        For i = 0 To dt.Rows.Count - 1
            sDistID = ""
            nPropID = 0

            If Not IsDBNull(dt.Rows(i).Item(sSGColname)) Then
                sDistID = dt.Rows(i).Item(sSGColname)
            Else
                sDistID = ""
            End If

            If Not IsDBNull(dt.Rows(i).Item("dist_id")) Then
                nPropID = dt.Rows(i).Item("dist_id")
            Else
                nPropID = 0
            End If

            ' Each line is the trimmed key and the district id, e.g. key " 0101 " in district 3
            ' becomes "0101,3"; a null key gives an empty key and a null district gives 0.
            PrintLine(nFileUnit, Trim(sDistID) & sDelimiter & nPropID)

        Next

        FileClose(nFileUnit)

        WriteExportFile = True

        Conn = Nothing
        dt = Nothing

        Exit Function
        '*****************************************************************
ErrHandler:
        MsgBox("Error in WriteExportFile. Error number: " & Err.Number & " Description: " & Err.Description, _
                            vbInformation, "Export File")
        ' Cleanup on error closes the file unit and the connection if they were opened.
        If nFileUnit <> 0 Then FileClose(nFileUnit)
        If Not Conn Is Nothing Then Conn.Close()
    End Function


End Class
