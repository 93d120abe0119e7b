' Provides database operations for SAG data and layer files, registered under a ProgId for COM
' callers. The XML getters and InsertSag pass straight through to other modules. The layer-file
' methods move files between disk and the LAYER_FILE blob column of the EDMS table through
' DxBlobUtil_ado. InsertLayerFile opens g_conDxData, takes an id from a sequence, inserts the EDMS
' row and then stores the blob under that id.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports esriDistGensag
Imports System.Runtime.InteropServices


<ProgId("DxData_NET.DxData")> _
Public Class DxData

    ''' <summary>
    ''' Scratch table shared by GetLayerTypes and GetNextEDMSId; each sets it to Nothing after
    ''' reading, so it holds no result between calls.
    ''' </summary>
    Dim dt As DataTable

    Dim m_StatVarsXml As String
    Dim m_SgXml As String
    Dim m_SaXml As String

    Public Function InsertSag(ByRef pDxSg As IDxSourceGeography, ByRef pDxSa As IDxSourceAttributes) As Boolean

        If DxCreateSAG.InsertSagRecords(pDxSg, pDxSa) Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function GetStatVarsXml(ByRef SA_ID As Integer) As String

        Return WriteXmlStatVars.WriteXmlStatsNode()

    End Function
    Public Function GetSAGXml() As String

        Return WriteXmlSAG.WriteSagXML()

    End Function
    Public Function GetEDMSXml() As String

        Return WriteXmlEDMS.WriteEdmsXML()

    End Function
    ''' <summary>
    ''' Writes the blob for the EDMS row with that id to the path in LayerFile; e.g. LayerId 42
    ''' gives the condition "EDMS_ID=42". Returns False and shows a message if retrieval fails.
    ''' </summary>
    Public Function GetLayerFile(ByRef LayerId As Integer, ByRef LayerFile As String) As Boolean
        Dim dx_blob As DxBlobUtil_ado

        GetLayerFile = False

        dx_blob = New DxBlobUtil_ado
        Dim sServerFile As String = LayerFile
        ' An existing file at the target path is removed first, so a failed retrieve leaves no
        ' earlier copy there to be taken for the result.
        If File.Exists(sServerFile) Then
            File.Delete(sServerFile)
        End If

        dx_blob.ServerConnectString = g_DxAdmin.GetDxBlobConnectString()
        dx_blob.BlobField = "LAYER_FILE"
        dx_blob.BlobTable = "EDMS"
        If Not dx_blob.Retrieve(sServerFile, "EDMS_ID=" & LayerId) Then
            MsgBox("Error retrieving layer file " & sServerFile & " from EDMS database", MsgBoxStyle.Information, "esriDistDBM - DxData")
            Exit Function
        Else
            GetLayerFile = True
        End If
       
    End Function
    ''' <summary>
    ''' Reads the file at LayerFile into the LAYER_FILE blob of the EDMS row with that id. A missing
    ''' file is reported, and False returned, before any connection is made.
    ''' </summary>
    Public Function StoreLayerFile(ByRef LayerId As Integer, ByRef LayerFile As String) As Boolean
        Dim dx_blob As DxBlobUtil_ado

        StoreLayerFile = False
        dx_blob = New DxBlobUtil_ado

        If Not File.Exists(LayerFile) Then
            MsgBox("Error: Layer file " & LayerFile & " does not exist", MsgBoxStyle.Information, "esriDistDBM - DxData")
            Exit Function
        End If


        dx_blob.ServerConnectString = g_DxAdmin.GetDxBlobConnectString()
        dx_blob.BlobField = "LAYER_FILE"
        dx_blob.BlobTable = "EDMS"
        If Not dx_blob.Store(LayerFile, "EDMS_ID=" & LayerId) Then
            MsgBox("Error storing layer file " & LayerFile & " to EDMS database", MsgBoxStyle.Information, "esriDistDBM - DxData")
            Exit Function
        Else
            StoreLayerFile = True
        End If


    End Function
    Public Function GetLayerTypes() As ArrayList
        Dim sSQL As String
        Dim i As Integer
        Dim LayerTypes As New ArrayList

        ' Each returned row becomes one "type:category" string, in the order the query yields
        ' them.
        sSQL = "select edms_type, edms_category from dx.lov_edms_types"

        g_conDxData.Connect()

        dt = g_conDxData.ExecuteSql(sSQL)
        For i = 0 To dt.Rows.Count - 1
            LayerTypes.Add(dt.Rows(i).Item(0) & ":" & dt.Rows(i).Item(1))
        Next

        dt = Nothing

        g_conDxData.Disconnect()

        Return LayerTypes

    End Function

    ''' <summary>
    ''' The row is inserted first so StoreLayerFile has an EDMS_ID to match, and it is deleted again
    ''' if storing the file fails. Each text value has single quotes doubled, e.g. ab'c is sent as
    ''' ab''c.
    ''' </summary>
    Public Function InsertLayerFile(ByRef edms_name As String, _
                                    ByRef edms_type As String, _
                                    ByRef edms_description As String, _
                                    ByRef table_owner As String, _
                                    ByRef table_name As String, _
                                    ByRef state_code As String, _
                                    ByRef layer_file As String) As Boolean


        Dim SQL As String
        Dim next_id As Integer

        SQL = Nothing

        InsertLayerFile = False

        g_conDxData.Connect()

        ' GetNextEDMSId runs on the connection opened just above; it does not connect by itself.
        next_id = GetNextEDMSId()

        SQL = SQL & "insert into edms "
        SQL = SQL & "(edms_id, edms_name, edms_type, edms_desc, owner, table_name, state_code)"
        SQL = SQL & "values(" & next_id & ",'" & Replace(edms_name, "'", "''") & "','" & Replace(edms_type, "'", "''") & "',"
        SQL = SQL & "'" & Replace(edms_description, "'", "''") & "','" & Replace(table_owner, "'", "''") & "','" & Replace(table_name, "'", "''") & "',"
        SQL = SQL & "'" & Replace(state_code, "'", "''") & "')"

        If g_conDxData.Execute(SQL) < 1 Then
            g_conDxData.Disconnect()
            Exit Function
        End If
        ' On failure the new row is removed, so no EDMS row is left without its layer file.
        If Not StoreLayerFile(next_id, layer_file) Then
            g_conDxData.ExecuteSql("delete from edms where edms_id = " & next_id)
            g_conDxData.Disconnect()
            Exit Function
        End If

        g_conDxData.Disconnect()
        Return True

    End Function
    ''' <summary>
    ''' Draws the next value from seq_edms_id; g_conDxData must already be connected. Returns 0,
    ''' with a message, when the query gives no row.
    ''' </summary>
    Private Function GetNextEDMSId() As Integer

        Dim SQL As String

        SQL = "select seq_edms_id.nextval from dual"
        dt = g_conDxData.ExecuteSql(SQL)
        If dt.Rows.Count <> 0 Then
            GetNextEDMSId = CInt(dt.Rows(0).Item(0))
        Else
            GetNextEDMSId = 0
            MsgBox("Error: Unable to retrieve EDMS ID", MsgBoxStyle.Critical, "esriDBMDist - DxData Module")
        End If

        dt = Nothing
        Return GetNextEDMSId
    End Function

End Class
