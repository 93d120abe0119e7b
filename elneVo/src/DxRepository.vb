' Manages template files kept in the DXRM table of the DxData database. Publishing inserts an
' attribute row whose id comes from an Oracle sequence, then loads the file (and optionally a
' metadata XML file) into that row's large-object columns through DxBlobUtil_ado, and deletes the
' row again if any store fails. Copying deletes the target paths and writes the stored columns
' back out to them. Listing queries every row into an XML text, writes it to dxrm.xml under
' g_LogHome, and returns the file's contents. The shared connection is opened on construction, and
' the fields dt and q are scratch state passed between the private helpers.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB

''' <summary>
''' COM ProgId under which this class is registered for COM clients.
''' </summary>
<ProgId("DxRepository_NET.DxRepository")> _
Public Class DxRepository

#Region "Class Initialize and Terminate"

    Private Sub Class_Initialize_Renamed()
        ' Every public method depends on this connection being open: the inserts, deletes,
        ' sequence query and listing query all run through g_conDxData.
        g_conDxData.Connect()
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        g_conDxData.Disconnect()
        dt = Nothing
    End Sub

#End Region

#Region "Window Size and Placement Procedures"

#End Region

#Region "Declarations"

    ''' <summary>
    ''' Holds the result of the last query; GetNextId and WriteXml each fill it and then set it to
    ''' Nothing.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Double-quote character used to wrap XML attribute values. WriteXml sets it before calling
    ''' GetAttributeString, which reads it.
    ''' </summary>
    Private q As String

#End Region

#Region "Procedures"
    ' This set of function is an interface between DxRepository table and the framework and dbm
    Public Function GetTemplates() As String
        GetTemplates = WriteXml()
    End Function
    Public Function PublishTemplate(ByRef dxrm_name As String, _
                                              ByRef dxrm_type As String, _
                                              ByRef dxrm_subtype As String, _
                                              ByRef dxrm_desc As String, _
                                              ByRef dxrm_file As String _
                                              ) As Boolean
        'Stores file (template) that is in the HD to DxData database with attributes
        'Returns TRUE if success/FALSE if failure
        Dim b As Boolean, s As String, Id As Integer

        ' Starting at False makes any early Exit Function return failure.
        b = False

        ' If the sequence query returns no row, Id is 0 and the insert is still attempted with
        ' that id.
        Id = GetNextId()
        ' Apostrophes are doubled so a value such as Joe's is written as 'Joe''s' and stays inside
        ' its SQL string literal.
        s = "insert into dxrm " _
            & "(dxrm_id, dxrm_name, dxrm_type, dxrm_subtype, dxrm_desc) " _
            & "values(" & Id & ",'" & Replace(dxrm_name, "'", "''") & "','" & Replace(dxrm_type, "'", "''") & "','" _
            & Replace(dxrm_subtype, "'", "''") & "','" & Replace(dxrm_desc, "'", "''") & "')"
        ' A result below 1 is treated as a failed insert, so no file is stored and False is
        ' returned.
        If g_conDxData.Execute(s) < 1 Then
            Exit Function
        End If

        ' The file goes into the row just inserted, matched by DXRM_ID. If storing fails, the row
        ' is deleted so no template row is left without its file.
        b = StoreFile(Id, "dxrm_file", dxrm_file)
        If Not b Then g_conDxData.ExecuteSql("delete from dxrm where dxrm_id = " & Id)
        PublishTemplate = b
    End Function
    Public Function PublishTemplateWithMetadata(ByRef dxrm_name As String, _
                                              ByRef dxrm_type As String, _
                                              ByRef dxrm_subtype As String, _
                                              ByRef dxrm_desc As String, _
                                              ByRef dxrm_file As String, _
                                              ByRef dxrm_xml As String _
                                              ) As Boolean
        'Stores files (template and metadata) that are in the HD to DxData database with attributes
        'Returns TRUE if success/FALSE if failure
        Dim b As Boolean, s As String, Id As Integer

        b = False

        Id = GetNextId()
        s = "insert into dxrm " _
            & "(dxrm_id, dxrm_name, dxrm_type, dxrm_subtype, dxrm_desc) " _
            & "values(" & Id & ",'" & Replace(dxrm_name, "'", "''") & "','" & Replace(dxrm_type, "'", "''") & "','" _
            & Replace(dxrm_subtype, "'", "''") & "','" & Replace(dxrm_desc, "'", "''") & "')"
        If g_conDxData.Execute(s) < 1 Then
            Exit Function
        End If

        ' The template file is stored first, and the metadata only after that succeeds.
        b = StoreFile(Id, "dxrm_file", dxrm_file)

        If Not b Then
            g_conDxData.ExecuteSql("delete from dxrm where dxrm_id = " & Id)
            Exit Function
        End If

        ' If the metadata store fails, deleting the row also discards the template file that was
        ' already stored.
        b = StoreFile(Id, "dxrm_xml", dxrm_xml)
        If Not b Then g_conDxData.ExecuteSql("delete from dxrm where dxrm_id = " & Id)
        PublishTemplateWithMetadata = b
    End Function
    Public Function CopyTemplate(ByRef Id As Integer, ByRef OutputFile As String) As Boolean
        'Retrieves file from the DxData database to local HD
        'Returns TRUE if success/FALSE if failure
        Dim b As Boolean
        Dim s As String
        Dim pBlob As elneVo.DxBlobUtil_ado
        pBlob = New DxBlobUtil_ado
        b = False
        'Delete file if it exists
        s = OutputFile
        ' Removing any existing file first means an old copy at this path cannot be mistaken for
        ' the retrieved one.
        If File.Exists(s) Then File.Delete(s)

        ' Start reading the data from the database

        pBlob.ServerConnectString = g_DxAdmin.GetDxBlobConnectString

        pBlob.BlobField = "DXRM_FILE"
        pBlob.BlobTable = "DXRM"
        ' Writes the DXRM_FILE column of the row with this id to the output path.
        If Not pBlob.Retrieve(s, "DXRM_ID=" & Id) Then
            MsgBox("Error retrieving file " & s & " from DXRM database", MsgBoxStyle.Information, _
                   "esriDistDBM - DxRepository")
            Exit Function
        End If
        b = True

        CopyTemplate = b
    End Function
    Public Function CopyTemplateWithMetadata(ByRef Id As Integer, _
                                             ByRef OutputFile As String, _
                                             ByRef XmlFile As String) As Boolean
        'Retrieves files (template and metadata) from the DxData database
        'Returns TRUE if success/FALSE if failure
        Dim b As Boolean
        Dim pBlob As DxBlobUtil_ado


        b = False
        ' Delete files if they exist
        pBlob = New DxBlobUtil_ado
        ' Both targets are removed before either column is read.
        If File.Exists(OutputFile) Then File.Delete(OutputFile)
        If File.Exists(XmlFile) Then File.Delete(XmlFile)
        ' Start reading the data from the database
        pBlob.ServerConnectString = g_DxAdmin.GetDxBlobConnectString
        pBlob.BlobTable = "DXRM"
        pBlob.BlobField = "DXRM_FILE"
        If Not pBlob.Retrieve(OutputFile, "DXRM_ID=" & Id) Then
            MsgBox("Error retrieving file " & OutputFile & " from DXRM database", MsgBoxStyle.Information, _
                   "esriDistDBM - DxRepository")
            Exit Function
        End If
        ' The same helper object is reused; only the column changes. The XML column is read with
        ' RetrieveClob, and the template file with Retrieve.
        pBlob.BlobField = "DXRM_XML"
        ' If this step fails, the template file written just before stays on disk while False is
        ' returned.
        If Not pBlob.RetrieveClob(XmlFile, "DXRM_ID=" & Id) Then
            MsgBox("Error retrieving file " & XmlFile & " from DXRM database", MsgBoxStyle.Information, _
                   "esriDistDBM - DxRepository")
            Exit Function
        End If
        b = True

        CopyTemplateWithMetadata = b
    End Function
    Private Function StoreFile(ByRef Id As Integer, _
                               ByRef BlobField As String, _
                               ByRef FileName As String) As Boolean
        'Stores file (template / metadata) that is in the HD to DxData database with attributes
        'Returns TRUE if success/FALSE if failure
        Dim b As Boolean
        Dim pBlob As DxBlobUtil_ado
        pBlob = New DxBlobUtil_ado
        b = False
        ' A missing source file is reported before any connection to the blob store is set up.
        If Not File.Exists(FileName) Then
            MsgBox("Error: File " & FileName & " does not exist", MsgBoxStyle.Information, _
                "esriDistDBM - DxRepository")
            Exit Function
        End If
        pBlob.ServerConnectString = g_DxAdmin.GetDxBlobConnectString
        pBlob.BlobField = BlobField
        pBlob.BlobTable = "DXRM"
        ' The file's contents are written into the named column of the existing row selected by
        ' the DXRM_ID condition.
        If Not pBlob.Store(FileName, "DXRM_ID=" & Id) Then
            MsgBox("Error storing file " & FileName & " to DXRM database", MsgBoxStyle.Information, _
                   "esriDistDBM - DxRepository")
            Exit Function
        End If
        b = True
        StoreFile = b
    End Function

    Private Function GetNextId() As Integer
        'Retrieves dxrm_id from oracle sequence
        'Returns 0 if error
        Dim s As String
        ' Each call takes the next value from seq_dxrm_id, so a failed publish still uses up an
        ' id.
        s = "select " & "seq_dxrm_id" & ".nextval from dual"
        dt = g_conDxData.ExecuteSql(s)
        ' An empty result returns 0 and shows a message instead of raising an error.
        If dt.Rows.Count <> 0 Then
            GetNextId = CInt(dt.Rows(0).Item(0))
        Else
            GetNextId = 0
            MsgBox("Error: Unable to retrieve DXRM ID", MsgBoxStyle.Critical, "esriDBMDist - DxRepository")
        End If
        dt = Nothing
    End Function

    Private Function WriteXml() As String
        ' Purpose:  Writes the list of templates to an xml file and returns its contents
        Dim sNodeName As String
        Dim i As Integer, g_xmlSegFldPrefix As String
        Dim s As String, sTime As String, sSql As String
        Dim fn As Short

        q = Chr(34)
        ' Time of day formatted for the time attribute of the root element.
        sTime = VB6.Format(TimeOfDay, "c")

        'set up log file
        s = g_LogHome & "\" & "dxrm.xml"
        fn = FreeFile()
        ' Output mode creates dxrm.xml or overwrites it on every call.
        FileOpen(fn, s, OpenMode.Output)

        sNodeName = Nothing
        sNodeName = sNodeName & "dxrm_id"
        sNodeName = sNodeName & "," & "dxrm_name"
        sNodeName = sNodeName & "," & "dxrm_type"
        ' nvl turns a null subtype into 'none' and a null description into a single space, so CStr
        ' never gets DBNull for these two columns.
        sNodeName = sNodeName & "," & "nvl(dxrm_subtype, 'none') as dxrm_subtype"
        sNodeName = sNodeName & "," & "nvl(dxrm_desc, ' ') as dxrm_desc"
        ' Rows are ordered by type and then by name, so the XML groups templates by type.
        sSql = "select " & sNodeName & " from dxdata.dxrm order by dxrm_type, dxrm_name"
        dt = g_conDxData.ExecuteSql(sSql)
        ' The root element records which server produced the list and when.
        PrintLine(fn, "<dxrm server=" & q & g_ServerName & q & " time=" & q & sTime & q & ">")
        For i = 0 To dt.Rows.Count - 1
            g_xmlSegFldPrefix = "<template "
            ' Values are written between double quotes, with &, <, >, double quotes and apostrophes
            ' escaped as XML entities.
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & GetAttributeString("id", CStr(dt.Rows(i).Item("dxrm_id"))) & " "
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & GetAttributeString("name", CStr(dt.Rows(i).Item("dxrm_name"))) & " "
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & GetAttributeString("type", CStr(dt.Rows(i).Item("dxrm_type"))) & " "
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & GetAttributeString("subtype", CStr(dt.Rows(i).Item("dxrm_subtype"))) & " "
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & GetAttributeString("desc", CStr(dt.Rows(i).Item("dxrm_desc"))) & " "
            g_xmlSegFldPrefix = g_xmlSegFldPrefix & " />"
            ' Each template element is indented by three spaces under the root.
            PrintLine(fn, SPC(3), g_xmlSegFldPrefix)
        Next
        PrintLine(fn, "</dxrm>")
        PrintLine(fn)
        FileClose(fn)
        dt = Nothing
        fn = FreeFile()
        ' The file is opened again for input and read back whole, LOF giving its length, so the
        ' returned string is exactly what was written, trailing blank line included.
        FileOpen(fn, s, OpenMode.Input)
        WriteXml = InputString(fn, LOF(fn))
        FileClose(fn)
    End Function

    Private Function GetAttributeString(ByRef key As String, ByRef val_Renamed As String) As String
        ' For example, key "name" and value A<B give name="A&lt;B".
        GetAttributeString = key & "=" & q & System.Security.SecurityElement.Escape(val_Renamed) & q
    End Function

#End Region

End Class
