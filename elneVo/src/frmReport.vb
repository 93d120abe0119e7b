' Builds a fixed-width text report of every row of statistics returned for the active plan, shows
' it in a rich text box and lets the user save it as a text file. Each time the form is activated,
' GenerateReport reads the plan from g_ActivePlan and runs the statistics SQL from g_DxSql through
' g_conDxUser into dtStats. PopulateReport then turns each column into a 10-character
' right-aligned field followed by five spaces. It keeps the text in m_sRichText and also puts it
' in richReport. cmdSave writes that buffer to disk. Resize keeps the buttons at the bottom right
' and lets the report fill the space above them.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmReport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Query result set by GenerateReport and read by PopulateReport; released when the form
	''' closes.
	''' </summary>
	Dim dtStats As DataTable
	Dim m_nPlanID As Integer
	Dim m_sPlanName As String
    ''' <summary>
    ''' Report text built by PopulateReport; cmdSave writes this buffer, not the current contents of
    ''' richReport.
    ''' </summary>
    Dim m_sRichText As String = Nothing
	''' <summary>
	''' Guards against re-entry, because message boxes shown during generation deactivate the form
	''' and reactivate it when they close.
	''' </summary>
	Dim m_bGenerating As Boolean = False
	
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		
		Dim nOutFile As Integer
		Dim sFile, Dir, filename As String
		Dim sName As Object
		
		On Error GoTo cmdSave_Click_Error
		
		' The plan name is the suggested file name.
		dlgSave.FileName = m_sPlanName
		dlgSave.Filter = "Report (*.txt)|*.txt"
		dlgSave.DefaultExt = "Report (*.txt)|*.txt"
		If dlgSave.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
			Exit Sub
		End If
		
		sFile = dlgSave.FileName
		If System.IO.File.Exists(sFile) Then
			If MsgBox("Replacing the existing file?", MsgBoxStyle.YesNo, "Save Report File") = MsgBoxResult.No Then
				Exit Sub
			End If
		End If
		Dir = System.IO.Path.GetDirectoryName(sFile)
		If Not System.IO.Directory.Exists(Dir) Then
			MsgBox("Invalid filename: " & sFile & ".", MsgBoxStyle.Information, "Save Plan Report")
			Exit Sub
		End If
		filename = System.IO.Path.GetFileName(sFile)
		' A name such as ".txt" splits into {"", "txt"}; the empty part before the dot is
		' rejected.
		If InStr(filename, ".") > 0 Then
			sName = Split(filename, ".")
			If Len(sName(0)) = 0 Then
				MsgBox("Invalid filename: " & sFile & ".", MsgBoxStyle.Information, "Save Plan Report")
				Exit Sub
			End If
		End If
        'save
        nOutFile = FreeFile()

        If Len(sFile) <> 0 Then
            FileOpen(nOutFile, sFile, OpenMode.Output)
            PrintLine(nOutFile, m_sRichText)
            FileClose(nOutFile)
        End If
		m_sRichText = Nothing
		Exit Sub
		
cmdSave_Click_Error: 
		If Err.Number = 32755 Then 'user pressed the cancel button
			
		Else
			MsgBox("Error in saving the report.", MsgBoxStyle.Information, "Unexpected Error")
		End If
	End Sub
	
	
	''' <summary>
	''' Runs on every activation, so the report is rebuilt from current data whenever the form
	''' regains focus.
	''' </summary>
	Private Sub frmReport_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If m_bGenerating Then Exit Sub
		m_bGenerating = True
		GenerateReport()
		m_bGenerating = False
	End Sub
	
	Private Sub GenerateReport()
		
		On Error GoTo DebugsVBAError
		Dim sSql As String
		Dim nActivePlan As Integer
		Dim oColl As ArrayList
		
		If g_ActivePlan Is Nothing Then
			MsgBox("Error accessing plan properties.")
			Exit Sub
		End If
		
		oColl = New ArrayList
		nActivePlan = g_ActivePlan.CurrentDistrictNumber
		m_nPlanID = g_ActivePlan.PlanID
		m_sPlanName = g_ActivePlan.PlanName
        Write2Log("Generating Statistic values for report " & CStr(m_nPlanID))

        'get all statistic values for all districts
        sSql = g_DxSql.GetCurrentStatsSql
		' A Nothing result is reported as a data error, and no report is built.
		dtStats = g_conDxUser.ExecuteSql(sSql)
		If Not dtStats Is Nothing Then
			PopulateReport((nActivePlan))
		Else
			MsgBox("Error accessing the report data.")
		End If
        Write2Log("created report for Plan " & CStr(m_nPlanID))
        oColl = Nothing
		
		Exit Sub
		
DebugsVBAError: 
        MsgBox("Error in GenerateReport. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Generate Report")
	End Sub
	
	Private Sub PopulateReport(ByVal nCurDist As Integer)

		Dim oDataCol As DataColumn
		Dim oDataCols As DataColumnCollection
		Dim i As Short
		Dim sColName As String
		Dim vVal As Object
		Dim sTmp As String
		Dim sSpace As String
		Dim sSpaceDefault As String
		Dim nColCnt As Integer
		Dim oDataRow As DataRow
		Dim oDataRows As DataRowCollection
		Dim r As Integer
		Dim dWidth As Double
		
		On Error GoTo DebugsVBAError
		' Clear the buffer so repeated activations do not append to the previous report.
		m_sRichText = Nothing
		oDataCols = dtStats.Columns
		If oDataCols Is Nothing Then
			Exit Sub
		End If
		sSpace = "     "
		sSpaceDefault = "     "
		
        ' Header row: each column name is proper-cased, right-aligned to 10 characters and
        ' followed by five spaces, so a column takes 15 characters.
        For i = 0 To oDataCols.Count - 1
            oDataCol = oDataCols.Item(i)
            sColName = oDataCol.ColumnName
			sTmp = StrConv(sColName, VbStrConv.ProperCase)
			sTmp = GetFixedLenString(sTmp) 'Format string
			m_sRichText = m_sRichText & sTmp & sSpace
		Next 
        nColCnt = oDataCols.Count
		' Example: 4 columns give 4*1606+730 = 7154 twips; if that is wider than the box, the
		' right margin is widened so lines do not wrap.
		dWidth = (nColCnt * 1606) + 730 'each column is 1606 TWIPS
		If dWidth > PixelsToTwipsX(Me.richReport.Width) Then
			richReport.RightMargin = TwipsToPixelsX(dWidth)
		End If
		m_sRichText = m_sRichText & vbCrLf
		oDataRows = dtStats.Rows
		For r = 0 To dtStats.Rows.Count - 1
            oDataRow = oDataRows.Item(r)
            ' Each row starts with a line break, so with the break after the header a blank line
            ' separates the header from the first row.
            m_sRichText = m_sRichText & vbCrLf
            For i = 0 To oDataCols.Count - 1
                oDataCol = oDataCols.Item(i)
                vVal = oDataRow(oDataCol.ColumnName)
                ' A null cell adds blank padding so later values stay under their headers.
                If Not IsDbNull(vVal) Then
                    ' Values whose text contains a decimal point are rounded to two places, e.g.
                    ' 12.3456 becomes 12.35; whole numbers are left alone.
                    If InStr(vVal, ".") > 0 Then
                        vVal = Math.Round(vVal, 2)
                    End If
                    sTmp = GetFixedLenString(vVal)

                    m_sRichText = m_sRichText & sTmp & sSpace
                Else
                    m_sRichText = m_sRichText & GetFixedLenString("") & sSpace
                End If

            Next
        Next 
        richReport.Text = m_sRichText
		oDataCol = Nothing
		oDataCols = Nothing
		Exit Sub
		
DebugsVBAError: 
		MsgBox("Error in PopulateReport. Error number: " & Err.Number & " Description: " & Err.Description, MsgBoxStyle.Information, "Populate Report")
	End Sub
	
	Private Sub frmReport_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Dim nBorder As Integer
		
		nBorder = 50
		' Layout changes only when the client area is larger than 1584 by 2376 twips; smaller
		' sizes keep the last layout.
		If PixelsToTwipsY(Me.ClientRectangle.Height) > 1584 And PixelsToTwipsX(Me.ClientRectangle.Width) > 2376 Then
			' Both buttons sit 50 twips from the bottom and right edges, sized by cmdSave; Save is
			' placed a further 1320 twips left of Close.
			cmdClose.Top = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - (PixelsToTwipsY(cmdSave.Height) + nBorder))
			cmdClose.Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - (PixelsToTwipsX(cmdSave.Width) + nBorder))
			
			cmdSave.Top = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - (PixelsToTwipsY(cmdSave.Height) + nBorder))
			cmdSave.Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - (PixelsToTwipsX(cmdSave.Width) + nBorder) - 1320)
			
			richReport.Top = TwipsToPixelsY(60 * 8)
			richReport.Left = TwipsToPixelsX(50)
            ' The report starts 480 twips from the top and reaches down to just above the buttons.
            richReport.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - (PixelsToTwipsY(cmdSave.Height) + 2 * nBorder) - (8 * 60))
            richReport.Width = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
			
		End If
	End Sub
	
	Private Sub frmReport_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		dtStats = Nothing
	End Sub
	
	''' <summary>
	''' Pads on the left with spaces up to 10 characters so values line up right-aligned, e.g. "123"
	''' becomes seven spaces plus "123"; strings of 10 or more characters are returned unchanged.
	''' </summary>
	Private Function GetFixedLenString(ByVal sVal As String) As String
		Dim i, nLen, nLenVal As Short
		Dim sTmp As String
		sTmp = "" 'initialize
		nLenVal = 10 'default length
		nLen = Len(sVal)
		If nLen >= nLenVal Then
			sTmp = Strings.Left(sVal, nLenVal)
			GetFixedLenString = sVal
			Exit Function
		Else
            For i = 1 To nLenVal - nLen
                sTmp = sTmp & " "
            Next 
			GetFixedLenString = sTmp & sVal
		End If
		
	End Function
End Class
