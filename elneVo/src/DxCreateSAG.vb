' Registers a new source geography and its matching attribute source. It fills both objects with
' table names and fresh sequence IDs and writes their rows to dx_sg and dx_sa. It then lists each
' selected geography unit in the state's dx_sg_xref and stores the pair's summed attribute total
' in dx_sag_xref. InsertSagRecords runs these steps in a fixed order on an open connection. The
' two objects are shared through module fields, and pDxSAG is pointed at one or the other to reach
' the properties both expose through IDxSAG.
Imports esriDistGensag

Module DxCreateSAG
    ''' <summary>
    ''' Scratch table for query results; each step replaces it.
    ''' </summary>
    Private dt As DataTable
    Private pDxSg As IDxSourceGeography
    Private pDxSa As IDxSourceAttributes
    ''' <summary>
    ''' Reassigned before each use. The conversion happens at run time, so an object that does not
    ''' implement IDxSAG would raise InvalidCastException.
    ''' </summary>
    Private pDxSAG As IDxSAG

    Public Function InsertSagRecords(ByRef DxSg As IDxSourceGeography, ByRef DxSa As IDxSourceAttributes) As Boolean
        Dim retval As Boolean = False

        InitMain.g_conDxData.Connect()
        ' The connection opens before the Try but closes in Finally, so it is released even when a
        ' step throws.
        Try

        pDxSg = DxSg
        pDxSa = DxSa

        ' Both objects are filled before any insert because the inserts read the IDs and table
        ' names set here. PopulateSaObject also copies the state over from the geography object.
        PopulateSgObject()
        PopulateSaObject()
        ' Results are combined with And, so every insert runs and a failure in any of them makes
        ' the result False. InsertSgXrefRecords returns nothing and does not affect the result.
        retval = InsertSgRecord()
        retval = InsertSaRecord() And retval
        InsertSgXrefRecords()
        ' Runs last because its total is summed through the dx_sg_xref rows inserted just before
        ' it.
        retval = InsertSagXrefRecord() And retval

        Finally
        InitMain.g_conDxData.Disconnect()
        End Try

        Return retval

    End Function
    ''' <summary>
    ''' Walks the geography object's selection cursor and inserts a (sg_name_id, sg_id) row into
    ''' &lt;State&gt;.dx_sg_xref for each row's SG_ID. The insert names no columns, so it depends on
    ''' the table's column order. An empty selection inserts nothing.
    ''' </summary>
    Private Sub InsertSgXrefRecords()
        Dim SgNameId As Integer
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim sgId As Integer
        Dim State As String
        Dim sql As String

        pDxSAG = pDxSg
        SgNameId = pDxSAG.ID
        State = pDxSAG.State

        pCursor = pDxSg.SelectionSet
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            sgId = pRow.Value(pRow.Fields.FindField("SG_ID"))

            sql = "insert into "
            sql = sql & State & ".dx_sg_xref values("
            sql = sql & SgNameId & ", " & sgId & ")"
            InitMain.g_conDxData.Execute(sql)

            pRow = pCursor.NextRow
        Loop
        pRow = Nothing
        If Not pCursor Is Nothing Then
            ' The cursor is a COM object, so it is released explicitly rather than left to garbage
            ' collection.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        End If

    End Sub
    ''' <summary>
    ''' Year 2000 selects the CENSUS00 tables and any other year the CENSUS90 tables. For state TX
    ''' and year 2000, the table is TX.CENSUS00 and the column TX.CENSUS00.SG_ID. The ID is drawn
    ''' last, from seq_dxsg_id.
    ''' </summary>
    Private Sub PopulateSgObject()
        pDxSAG = pDxSg
        If pDxSAG.Year = 2000 Then
            pDxSAG.TableName = pDxSAG.State & ".CENSUS00"
            pDxSAG.ColumnName = pDxSAG.TableName & ".SG_ID"
            pDxSg.XrefTable = "DX_CENSUS00_XREF"
            pDxSg.PcxTable = "DX_CENSUS00_PCX"
            pDxSg.LorxTable = "DX_CENSUS00_LORX"
        Else
            pDxSAG.TableName = pDxSAG.State & ".CENSUS90"
            pDxSAG.ColumnName = pDxSAG.TableName & ".SG_ID"
            pDxSg.XrefTable = "DX_CENSUS90_XREF"
            pDxSg.PcxTable = "DX_CENSUS90_PCX"
            pDxSg.LorxTable = "DX_CENSUS90_LORX"
        End If

        pDxSg.IsSingleParent = True
        pDxSg.ParentWhereClause = ""
        pDxSg.ParentSgId = 0
        pDxSAG.ID = GetNextSgNameId()
    End Sub
    ''' <summary>
    ''' Builds the attribute source as PL94-171, type "P", for the geography's state. The state must
    ''' be read through IDxSAG from the geography object before pDxSAG is switched to the attribute
    ''' object.
    ''' </summary>
    Private Sub PopulateSaObject()
        Dim State As String

        pDxSAG = pDxSg
        State = pDxSAG.State

        pDxSAG = pDxSa

        pDxSAG.ID = GetNextSaNameId()
        pDxSAG.Year = 2000
        pDxSAG.Name = "PL94-171"
        pDxSAG.SourceType = "P"
        pDxSAG.State = State
        ' Year was set to 2000 just above, so the PL00 names are the ones assigned.
        If pDxSAG.Year = 2000 Then
            pDxSAG.TableName = pDxSAG.State & ".PL00"
            pDxSAG.ColumnName = pDxSAG.TableName & ".SA_ID"
            pDxSa.UniverseColumn = pDxSAG.TableName & ".TOTAL"
            pDxSa.VarSetsTable = "DX_SA_PL00_SETS"
            pDxSa.VarDefsTable = "DX_SA_PL00_VARS"
        Else
            pDxSAG.TableName = pDxSAG.State & ".PL90"
            pDxSAG.ColumnName = pDxSAG.TableName & ".SA_ID"
            pDxSa.UniverseColumn = pDxSAG.TableName & ".TOTAL"
            pDxSa.VarSetsTable = "DX_SA_PL90_SETS"
            pDxSa.VarDefsTable = "DX_SA_PL90_VARS"
        End If

    End Sub
    ''' <summary>
    ''' Sums the total column of the attribute table over every unit listed in dx_sg_xref for this
    ''' geography ID. It joins the xref to the geography table by sg_id and the geography to the
    ''' attributes by sa_id. nvl turns the NULL sum over no rows into 0; two units with totals 100
    ''' and 250 give 350.
    ''' </summary>
    Private Function InsertSagXrefRecord() As Boolean
        Dim retval As Boolean = False
        Dim flds As String
        Dim vals As String
        Dim sql As String
        Dim s As String
        Dim saTable As String
        Dim saId As Integer
        Dim sgTable As String
        Dim State As String
        Dim sgId As Integer
        Dim SgNameId As Integer
        Dim sagTotal As Integer

        pDxSAG = pDxSa
        saTable = pDxSAG.TableName
        saId = pDxSAG.ID
        pDxSAG = pDxSg
        sgTable = pDxSAG.TableName
        State = pDxSAG.State
        sgId = pDxSAG.ID
        SgNameId = pDxSAG.ID

        ' The RULE hint asks Oracle to use its rule-based optimizer for this query.
        sql = "select /*+ RULE */ nvl(sum(sa.total),0) "
        sql = sql & "from " & saTable & " sa, "
        sql = sql & sgTable & " sg, " & State & ".dx_sg_xref x "
        sql = sql & "where "
        sql = sql & "x.sg_id = sg.sg_id and "
        sql = sql & "sg.sa_id = sa.sa_id and "
        sql = sql & "x.sg_name_id = " & sgId
        ' The query text is written to the log before it runs.
        WriteLog.Write2Log(sql)

        dt = InitMain.g_conDxData.ExecuteSql(sql)
        If dt.Rows.Count <> 0 Then
            sagTotal = dt.Rows(0).Item(0)
        Else
            MsgBox("Error: Unable to retrieve SAG Total", MsgBoxStyle.Critical, "esriDBMDist - DxCreateSAG Module")
            sagTotal = 0
        End If
        ' A zero total only raises a warning; the dx_sag_xref row is still written with 0.
        If sagTotal = 0 Then
            MsgBox("Warning: Calculated SAG Total of 0", MsgBoxStyle.Exclamation, "esriDBMDist - DxCreateSAG Module")
        End If
        dt = Nothing

        flds = flds & "sg_name_id,"
        flds = flds & "sa_name_id,"
        flds = flds & "sag_total"
        ' rownum < 1 returns no rows but gives a DataTable with the dx_sag_xref columns, ready for
        ' the new row.
        sql = "select " & flds & " from dx_sag_xref where rownum < 1"
        dt = InitMain.g_conDxData.ClientCursor(sql)
        Dim dr As DataRow = dt.NewRow
        With dr
            .BeginEdit()
            .Item("sg_name_id") = SgNameId
            vals = vals & SgNameId & ","
            .Item("sa_name_id") = saId
            vals = vals & saId & ","
            .Item("sag_total") = sagTotal
            vals = vals & sagTotal
            .EndEdit()
        End With
        dt.Rows.Add(dr)
        s = "INSERT INTO dx_sag_xref (" & flds & ") VALUES (" & vals & ")"
        ' UpdateDatabase receives the table, the schema select and the text insert; an empty
        ' returned string means success.
        If InitMain.g_conDxData.UpdateDatabase(dt, sql, s, "Insert") = "" Then
            retval = True
        Else
            retval = False
        End If
        dt = Nothing

        Return retval

    End Function
    ''' <summary>
    ''' Writes the attribute source to dx_sa with the same empty-schema pattern. In the text form,
    ''' every value is quoted, numbers included, and single quotes inside text are doubled.
    ''' </summary>
    Private Function InsertSaRecord() As Boolean
        Dim retval As Boolean = False
        Dim flds As String
        Dim sql As String
        Dim s As String
        Dim vals As String

        pDxSAG = pDxSa

        flds = flds & "sa_name_id,"
        flds = flds & "sa_name,"
        flds = flds & "sa_type,"
        flds = flds & "sa_description,"
        flds = flds & "sa_state,"
        flds = flds & "sa_year,"
        flds = flds & "sa_table_name,"
        flds = flds & "sa_column_name,"
        flds = flds & "sa_univ_column,"
        flds = flds & "sa_varsets_table,"
        flds = flds & "sa_vardefs_table"
        sql = "select " & flds & " from dx_sa where rownum < 1"
        dt = InitMain.g_conDxData.ClientCursor(sql)
        Dim dr As DataRow = dt.NewRow
        With dr
            .BeginEdit()
            .Item("sa_name_id") = pDxSAG.ID
            vals = vals & "'" & pDxSAG.ID & "',"
            .Item("sa_name") = pDxSAG.Name
            vals = vals & "'" & Replace(pDxSAG.Name, "'", "''") & "',"
            .Item("sa_type") = pDxSAG.SourceType
            vals = vals & "'" & Replace(pDxSAG.SourceType, "'", "''") & "',"
            .Item("sa_description") = pDxSAG.Description
            vals = vals & "'" & Replace(pDxSAG.Description, "'", "''") & "',"
            .Item("sa_state") = pDxSAG.State
            vals = vals & "'" & Replace(pDxSAG.State, "'", "''") & "',"
            .Item("sa_year") = pDxSAG.Year
            vals = vals & "'" & pDxSAG.Year & "',"
            .Item("sa_table_name") = pDxSAG.TableName
            vals = vals & "'" & Replace(pDxSAG.TableName, "'", "''") & "',"
            .Item("sa_column_name") = pDxSAG.ColumnName
            vals = vals & "'" & Replace(pDxSAG.ColumnName, "'", "''") & "',"
            .Item("sa_univ_column") = pDxSa.UniverseColumn
            vals = vals & "'" & Replace(pDxSa.UniverseColumn, "'", "''") & "',"
            .Item("sa_varsets_table") = pDxSa.VarSetsTable
            vals = vals & "'" & Replace(pDxSa.VarSetsTable, "'", "''") & "',"
            .Item("sa_vardefs_table") = pDxSa.VarDefsTable
            vals = vals & "'" & Replace(pDxSa.VarDefsTable, "'", "''") & "'"
            .EndEdit()
        End With
        dt.Rows.Add(dr)
        s = "INSERT INTO dx_sa (" & flds & ") VALUES (" & vals & ")"
        If InitMain.g_conDxData.UpdateDatabase(dt, sql, s, "Insert") = "" Then
            retval = True
        Else
            retval = False
        End If
        Return retval

    End Function
    ''' <summary>
    ''' Writes the geography source to dx_sg. The shared fields come through IDxSAG; the xref, pcx
    ''' and lorx tables, the summary level and the parent fields come from the geography interface.
    ''' </summary>
    Private Function InsertSgRecord() As Boolean
        Dim retval As Boolean = False
        Dim flds As String
        Dim vals As String
        Dim sql As String
        Dim s As String

        pDxSAG = pDxSg

        flds = flds & "sg_name_id,"
        flds = flds & "sg_name,"
        flds = flds & "sg_type,"
        flds = flds & "sg_description,"
        flds = flds & "sg_state,"
        flds = flds & "sg_year,"
        flds = flds & "sg_table_name,"
        flds = flds & "sg_column_name,"
        flds = flds & "sg_xref_table,"
        flds = flds & "sg_pcx_table,"
        flds = flds & "sg_lorx_table,"
        flds = flds & "sum_level,"
        flds = flds & "single_parent,"
        flds = flds & "parent_id,"
        flds = flds & "parent_where_clause"
        sql = "select " & flds & " from dx_sg where rownum < 1"
        dt = InitMain.g_conDxData.ClientCursor(sql)

        Dim dr As DataRow = dt.NewRow
        With dr
            .BeginEdit()
            .Item("sg_name_id") = pDxSAG.ID
            vals = vals & "'" & pDxSAG.ID & "',"
            .Item("sg_name") = pDxSAG.Name
            vals = vals & "'" & Replace(pDxSAG.Name, "'", "''") & "',"
            .Item("sg_type") = pDxSAG.SourceType
            vals = vals & "'" & Replace(pDxSAG.SourceType, "'", "''") & "',"
            .Item("sg_description") = pDxSAG.Description
            vals = vals & "'" & Replace(pDxSAG.Description, "'", "''") & "',"
            .Item("sg_state") = pDxSAG.State
            vals = vals & "'" & Replace(pDxSAG.State, "'", "''") & "',"
            .Item("sg_year") = pDxSAG.Year
            vals = vals & "'" & pDxSAG.Year & "',"
            .Item("sg_table_name") = pDxSAG.TableName
            vals = vals & "'" & Replace(pDxSAG.TableName, "'", "''") & "',"
            .Item("sg_column_name") = pDxSAG.ColumnName
            vals = vals & "'" & Replace(pDxSAG.ColumnName, "'", "''") & "',"
            .Item("sg_xref_table") = pDxSg.XrefTable
            vals = vals & "'" & Replace(pDxSg.XrefTable, "'", "''") & "',"
            .Item("sg_pcx_table") = pDxSg.PcxTable
            vals = vals & "'" & Replace(pDxSg.PcxTable, "'", "''") & "',"
            .Item("sg_lorx_table") = pDxSg.LorxTable
            vals = vals & "'" & Replace(pDxSg.LorxTable, "'", "''") & "',"
            .Item("sum_level") = pDxSg.SumLevel
            vals = vals & "'" & pDxSg.SumLevel & "',"
            ' single_parent is stored as a fixed "N".
            .Item("single_parent") = "N"
            vals = vals & "'N',"
            .Item("parent_id") = pDxSg.ParentSgId
            vals = vals & "'" & pDxSg.ParentSgId & "',"
            .Item("parent_where_clause") = pDxSg.ParentWhereClause
            vals = vals & "'" & Replace(pDxSg.ParentWhereClause, "'", "''") & "'"
            .EndEdit()
        End With
        dt.Rows.Add(dr)

        s = "INSERT INTO dx_sg (" & flds & ") VALUES (" & vals & ")"
        If InitMain.g_conDxData.UpdateDatabase(dt, sql, s, "Insert") = "" Then
            retval = True
        Else
            retval = False
        End If
        dt = Nothing

        Return retval

    End Function
    ''' <summary>
    ''' Draws the next seq_dxsa_id value. When no row comes back, it shows an error and returns 0,
    ''' which the caller stores as the ID.
    ''' </summary>
    Private Function GetNextSaNameId() As Integer
        Dim nextid As Integer
        Dim sql As String

        sql = "select seq_dxsa_id.nextval from dual"
        dt = InitMain.g_conDxData.ExecuteSql(sql)
        If dt.Rows.Count <> 0 Then
            nextid = dt.Rows(0).Item(0)
        Else
            nextid = 0
            MsgBox("Error: Unable to retrieve SA Name ID", MsgBoxStyle.Critical, "esriDBMDist - DxCreateSAG Module")
        End If
        dt = Nothing

        Return nextid

    End Function
    ''' <summary>
    ''' Works like GetNextSaNameId but on seq_dxsg_id. The result becomes the geography ID written
    ''' to dx_sg, dx_sg_xref and dx_sag_xref.
    ''' </summary>
    Private Function GetNextSgNameId() As Integer
        Dim nextid As Integer
        Dim sql As String

        sql = "select seq_dxsg_id.nextval from dual"
        dt = InitMain.g_conDxData.ExecuteSql(sql)
        If dt.Rows.Count <> 0 Then
            nextid = dt.Rows(0).Item(0)
        Else
            nextid = 0
            MsgBox("Error: Unable to retrieve SG Name ID", MsgBoxStyle.Critical, "esriDBMDist - DxCreateSAG Module")
        End If
        dt = Nothing

        Return nextid

    End Function


End Module
