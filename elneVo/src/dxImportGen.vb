' Loads district assignments from a comma-separated text file into the DX_PLAN_<id> table of a
' plan workspace. PopulateDxPlanTable asks for the file, has IsImportFileValid read it once to
' check the layout, then clears the table with DeleteRows and inserts one row per data line
' through a buffered insert cursor. The layout is a district count line, an SG key field line,
' then "key,district" lines, as dxExportGen writes them. DeleteRows wraps its deletion in an edit
' session, and on error AbortDeleteEdits undoes it before the error goes back to the caller.
Imports System.Data.OleDb
Imports System.IO
Imports esriDistGenSag
Imports ESRI.ArcGIS.Geodatabase
Imports esriDistGenPlan
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ProgId("dxImportGen_NET.dxImportGen")> _
Public Class dxImportGen
    ''' <summary>
    ''' Field separator for data lines; PopulateDxPlanTable sets it before IsImportFileValid runs,
    ''' and the check depends on it.
    ''' </summary>
    Private m_Delimiter As String
    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\dxImportGen.cls"

    ''' <summary>
    ''' Returns True only when every line has been inserted and the cursor flushed; each early jump
    ''' to err_wrap_up leaves the result False.
    ''' </summary>
    Public Function PopulateDxPlanTable(ByRef pPlanProps As IPlanProperties) As Boolean
        On Error GoTo ErrHandler
        Dim sImportFile As String

        m_Delimiter = ","

        Dim sSgFromFile As String
        Dim iDistrictIDFromFile As Integer

        Dim frm As New frmPlanExport()
        sImportFile = frm.GetPlanImportFileGen() 'Gets the name of the file from a FileOpen dialog
        Dim sDistNamePrefix As String = DistNamePrefix(pPlanProps.DistrictCaption)

        If sImportFile = "" Then  'Import file was not chosen in the FileOpen dialog
            PopulateDxPlanTable = False
            GoTo err_wrap_up
        End If
        If Not IsImportFileValid(sImportFile) Then
            GoTo err_wrap_up
        End If

        Dim pImportWS As IWorkspace
        Dim pDxAdmin_ado As DxAdmin_ado

        Dim sPlanWS As String
        sPlanWS = pPlanProps.PlanWorkspacePath
        pDxAdmin_ado = New DxAdmin_ado
        pImportWS = pDxAdmin_ado.GetDxWorkspace(sPlanWS)
        If pImportWS Is Nothing Then
            PopulateDxPlanTable = False
            MsgBox("Error opening plan workspace.", MsgBoxStyle.Information, "Import Plan")
            GoTo err_wrap_up
        End If

        ' The plan workspace path names a database file, so it is checked on disk as well as
        ' opened.
        If Not System.IO.File.Exists(sPlanWS) Then
            PopulateDxPlanTable = False
            MsgBox("Can not find the plan database file.", 0)
            GoTo err_wrap_up
        End If

        Dim plan_id As Integer
        plan_id = pPlanProps.PlanID

        Dim pFeatWS As IFeatureWorkspace
        Dim pTable As ITable
        Dim pCur As ICursor
        Dim pRowBuf As IRowBuffer

        pFeatWS = pImportWS
        pTable = pFeatWS.OpenTable("DX_PLAN_" & plan_id)

        Dim nFileUnit As Integer
        nFileUnit = FreeFile()
        FileOpen(nFileUnit, sImportFile, OpenMode.Input)

        Dim nNumDistricts As Integer
        Dim sSGKeyFld As String
        Dim nIdx As Integer

        nNumDistricts = pPlanProps.NumDistricts
        sSGKeyFld = pPlanProps.SGKeyFld
        nIdx = 0
        Dim sBuf As String
        Dim sSplit() As String
        Dim sDistName As String
        Dim sSGKeyFldFromFile As String

        Do While Not EOF(nFileUnit)
            sBuf = LineInput(nFileUnit)
            Select Case nIdx
                Case 0  'number of districts
                    ' Declining here leaves the table untouched, since rows are deleted only after
                    ' this check.
                    If CInt(sBuf) > nNumDistricts Then
                        If MsgBox("The number of districts in the import file is greater than the number of " & _
                                  "districts in the current plan. Do you want to Continue?", MsgBoxStyle.YesNo, "Import Plan") <> MsgBoxResult.Yes Then
                            PopulateDxPlanTable = False
                            GoTo err_wrap_up
                        End If
                    End If
                    ' Existing assignments are cleared once the district count is accepted. Every
                    ' data line then becomes a new row.
                    DeleteRows(pImportWS, "DX_PLAN_" & plan_id, Nothing)
                    ' The insert cursor is opened with buffering, so the Flush after the loop is
                    ' needed to write the last rows.
                    pCur = pTable.Insert(True)
                Case 1  'SG key field
                    sSGKeyFldFromFile = sBuf
                Case Else
                    sSplit = Split(sBuf, m_Delimiter)

                    sSgFromFile = sSplit(0)
                    iDistrictIDFromFile = sSplit(1)
                    ' District ids outside 1..count are stored as 0 "Unassigned"; e.g. with 5
                    ' districts, "K1,7" gives id 0, while "K1,3" gives the caption prefix followed
                    ' by 3.
                    If (iDistrictIDFromFile = 0) Or (iDistrictIDFromFile > nNumDistricts) Then
                        iDistrictIDFromFile = 0
                        sDistName = "Unassigned"
                    Else
                        sDistName = sDistNamePrefix & CStr(iDistrictIDFromFile)
                    End If
                    ' One row buffer is reused for every line; each field below is set on each
                    ' pass, so no value carries over from the previous line.
                    If pRowBuf Is Nothing Then
                        pRowBuf = pTable.CreateRowBuffer
                    End If
                    If pPlanProps.SGKeyFldType = esriFieldType.esriFieldTypeString Then
                        pRowBuf.Value(pRowBuf.Fields.FindField(sSGKeyFld)) = sSgFromFile
                    Else
                        ' Keys above 32767 would overflow CShort, so they are passed as text;
                        ' smaller numeric keys are stored as Short, e.g. "40000" stays text and
                        ' "120" becomes 120.
                        If sSgFromFile > 32767 Then
                            pRowBuf.Value(pRowBuf.Fields.FindField(sSGKeyFld)) = sSgFromFile
                        Else
                            pRowBuf.Value(pRowBuf.Fields.FindField(sSGKeyFld)) = CShort(sSgFromFile)
                        End If
                    End If
                    pRowBuf.Value(pRowBuf.Fields.FindField("DIST_ID")) = iDistrictIDFromFile
                    ' PROP_ID and PROP_NAME start equal to DIST_ID and DIST_NAME.
                    pRowBuf.Value(pRowBuf.Fields.FindField("PROP_ID")) = iDistrictIDFromFile
                    pRowBuf.Value(pRowBuf.Fields.FindField("LOCK_STATUS")) = "UNLOCKED"
                    pRowBuf.Value(pRowBuf.Fields.FindField("DIST_NAME")) = sDistName
                    pRowBuf.Value(pRowBuf.Fields.FindField("PROP_NAME")) = sDistName

                    pCur.InsertRow(pRowBuf)
            End Select
            nIdx = nIdx + 1
        Loop
        pCur.Flush()
        PopulateDxPlanTable = True
        FileClose(nFileUnit)
        nFileUnit = 0

err_wrap_up:
        ' The file is still open only when a jump arrives after it was opened; nFileUnit is reset
        ' to 0 after the normal close so it is not closed twice.
        If nFileUnit <> 0 Then
            FileClose(nFileUnit)
        End If
        If Not pCur Is Nothing Then
            Marshal.ReleaseComObject(pCur)
        End If

        Exit Function


' Errors raised by DeleteRows end here too, so a failed clear stops the import before any row is
' inserted.
ErrHandler:
        PopulateDxPlanTable = False
        MsgBox("Error in PopulateDxPlanTable. Error number: " & Err.Number & " Description: " & Err.Description, _
                            vbInformation, "Populate Plan Table")
        If nFileUnit <> 0 Then
            FileClose(nFileUnit)
        End If
        If Not pCur Is Nothing Then
            Marshal.ReleaseComObject(pCur)
        End If

    End Function
    Private Function IsImportFileValid(ByVal sFileName As String) As Boolean
        On Error GoTo ErrHandler

        Dim nFileUnit As Integer
        nFileUnit = FreeFile()
        FileOpen(nFileUnit, sFileName, OpenMode.Input)


        Dim sBuf As String

        Dim strMsg As String
        Dim strTitle As String
        Dim sSplit
        Dim bValid As Boolean

        Dim iIDx As Integer
        Dim iRecordCount As Integer

        strMsg = "Incorrect file format. No data imported."
        strTitle = "Import File"
        bValid = True
        iIDx = 0

        Do While Not EOF(nFileUnit)
            sBuf = LineInput(nFileUnit)
            Select Case iIDx
                Case 0  'number of districts
                    If Len(Trim(sBuf)) = 0 Then
                        MsgBox(strMsg, MsgBoxStyle.Information, strTitle)
                        bValid = False
                        GoTo Wrap_up
                    End If
                    If Not IsNumeric(sBuf) Then
                        MsgBox(strMsg, MsgBoxStyle.Information, strTitle)
                        bValid = False
                        GoTo Wrap_up
                    End If
                Case 1  'SG key field
                    If Len(Trim(sBuf)) = 0 Then
                        bValid = False
                        MsgBox(strMsg, MsgBoxStyle.Information, strTitle)
                        GoTo Wrap_up
                    End If
                    If IsNumeric(sBuf) Or InStr(sBuf, " ") > 0 Or InStr(sBuf, ",") > 0 Or InStr(sBuf, "/") > 0 Or InStr(sBuf, "\") > 0 Then
                        bValid = False
                        MsgBox(strMsg, MsgBoxStyle.Information, strTitle)
                        GoTo Wrap_up
                    End If
                Case Else
                    iRecordCount = iRecordCount + 1
                    sSplit = Split(sBuf, m_Delimiter)
                    If (UBound(sSplit) <> 1) OrElse Not IsNumeric(sSplit(1)) Then
                        MsgBox(strMsg, MsgBoxStyle.Information, strTitle)
                        bValid = False
                        Exit Do
                    End If
            End Select
            iIDx = iIDx + 1
        Loop

' Bad header and bad data lines both arrive here with bValid False, so the empty-file message
' shows only for an otherwise valid file.
Wrap_up:
        FileClose(nFileUnit)
        If bValid Then
            If iRecordCount = 0 Then
                MsgBox("No data in the import file.", MsgBoxStyle.Information, strTitle)
                bValid = False
            End If
        End If
        IsImportFileValid = bValid
        Exit Function

ErrHandler:
        IsImportFileValid = False
        MsgBox("Error in IsImportFileValid. Error number: " & Err.Number & " Description: " & Err.Description, _
                            vbInformation, "Populate Plan Table")

    End Function
    ''' <summary>
    ''' Deletes the rows matching pQF inside one edit session; passing Nothing, as the import does,
    ''' selects every row. Changes are saved only when StopEditing(True) is reached.
    ''' </summary>
    Private Sub DeleteRows(ByRef pWS As IWorkspace, sTableName As String, ByRef pQF As IQueryFilter)
        On Error GoTo ErrHandler

        Dim pFWS As IFeatureWorkspace
        Dim pWEdit As IWorkspaceEdit
        Dim pTable As ITable
        Dim pRowCur As ICursor
        Dim pRow As IRow
        Dim iRowCount As Integer

        pFWS = pWS
        pWEdit = pWS
        ' StartEditing(False) turns undo and redo off for this session.
        pWEdit.StartEditing(False)
        pWEdit.StartEditOperation()

        pTable = pFWS.OpenTable(sTableName)

        pRowCur = pTable.Update(pQF, False)
        pRow = pRowCur.NextRow
        Do While Not pRow Is Nothing
            iRowCount = iRowCount + 1

            pRowCur.DeleteRow()
            pRow = pRowCur.NextRow
        Loop

        pWEdit.StopEditOperation()
        pWEdit.StopEditing(True)

        If Not pRowCur Is Nothing Then
            Marshal.ReleaseComObject(pRowCur)   'Release each time in order to open table, add row
            'and apply editing changes.
        End If

        pFWS = Nothing
        pWEdit = Nothing
        pTable = Nothing
        pRowCur = Nothing
        pRow = Nothing

        Exit Sub

ErrHandler:
        ' The error number and text are copied first because the cleanup call runs its own error
        ' handling, which can reset Err.
        Dim lErrNum As Integer = Err.Number
        Dim sErrDesc As String = Err.Description
        AbortDeleteEdits(pWEdit, pRowCur)
        ' For this error number no message is shown here. The error is passed on to the caller,
        ' so the import does not go on.
        If lErrNum = -2147220655 Then    'No writelocks were obtained.
            Err.Raise(lErrNum, , sErrDesc)
        End If
        MsgBox("Error in DeleteRows. Error number: " & lErrNum & " Description: " & sErrDesc, _
                            vbInformation, "Delete Rows")
        Err.Raise(lErrNum, , sErrDesc)
    End Sub

    ''' <summary>
    ''' Releases the cursor and, if an edit session is still open, aborts the operation and stops
    ''' editing without saving, so no partial delete is kept. Errors during cleanup are ignored so
    ''' the caller's original error is the one raised.
    ''' </summary>
    Private Sub AbortDeleteEdits(ByVal pWEdit As IWorkspaceEdit, ByVal pRowCur As ICursor)
        On Error Resume Next
        If Not pRowCur Is Nothing Then
            Marshal.ReleaseComObject(pRowCur)
        End If
        If Not pWEdit Is Nothing Then
            If pWEdit.IsBeingEdited Then
                pWEdit.AbortEditOperation()
                pWEdit.StopEditing(False)
            End If
        End If
    End Sub


End Class
