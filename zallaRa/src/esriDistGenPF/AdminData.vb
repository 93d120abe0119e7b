Imports ESRI.ArcGIS.Geodatabase

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' The admin commands' access to the plan workspaces in PLAN_HOME and to their DX_ tables.
    ''' </summary>
    Friend Module AdminData

        ' A relative PLAN_HOME or TEMPLATES in aidist.ini is taken from the install folder.
        Friend Function InstallPath(ByVal sPath As String) As String
            ' Path.Combine returns sPath unchanged when it is already rooted, so an absolute
            ' setting is used as it stands. "Plans" becomes the install folder joined with
            ' "Plans".
            Return System.IO.Path.Combine(Global.zallaRa.My.Application.Info.DirectoryPath, sPath)
        End Function

        Friend Function PlanWorkspaces() As String()
            Dim sHome As String = InstallPath(elneVo.InitMain.g_PlanHome)
            ' A missing plan folder gives an empty array, not an error, so the workspace list
            ' simply stays empty.
            If Not System.IO.Directory.Exists(sHome) Then Return New String() {}
            Dim sFiles() As String = System.IO.Directory.GetFiles(sHome, "*.mdb")
            ' Plan paths are joined with "\" as the plan code splits them.
            For i As Integer = 0 To sFiles.Length - 1
                ' GetFiles returns full paths, so only the file name is kept and joined back onto
                ' sHome with "\". For example, "C:\App\Plans" and "ward.mdb" give
                ' "C:\App\Plans\ward.mdb".
                sFiles(i) = sHome & "\" & System.IO.Path.GetFileName(sFiles(i))
            Next
            Return sFiles
        End Function

        Friend Function OpenWorkspace(ByVal sPath As String) As IFeatureWorkspace
            ' A new instance is made on every call. Callers such as the AddSA handlers therefore
            ' reopen the workspace on each selection.
            Return New elneVo.DxAdmin_ado().GetDxWorkspace(sPath)
        End Function

        ' A shapefile path, or &lt;file.mdb&gt;\&lt;feature class&gt;.
        Friend Function OpenSource(ByVal sPath As String) As IFeatureClass
            ' On Windows the separator is already "\", so this leaves the path unchanged.
            sPath = sPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
            Dim sFolder As String = System.IO.Path.GetDirectoryName(sPath)
            Dim sName As String = System.IO.Path.GetFileNameWithoutExtension(sPath)
            Dim pFactory As IWorkspaceFactory
            ' "C:\d\src.mdb\tracts" gives the folder "C:\d\src.mdb" and the name "tracts", which
            ' opens as an Access geodatabase. "C:\d\tracts.shp" gives the folder "C:\d" and the
            ' name "tracts", which opens as a shapefile workspace.
            If sFolder.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then
                pFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
            Else
                pFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            End If
            Return CType(pFactory.OpenFromFile(sFolder, 0), IFeatureWorkspace).OpenFeatureClass(sName)
        End Function

        ' The rows of a DX_ table, read whole; the admin tables are small.
        Friend Function ReadRows(ByVal pTable As ITable) As List(Of IRow)
            Dim rows As New List(Of IRow)
            ' Recycling is False, so each NextRow returns a separate row object that can safely be
            ' kept in the list. A recycled cursor would reuse one object for every row.
            Dim pCursor As ICursor = pTable.Search(Nothing, False)
            Dim pRow As IRow = pCursor.NextRow
            Do Until pRow Is Nothing
                rows.Add(pRow)
                pRow = pCursor.NextRow
            Loop
            Return rows
        End Function

        Friend Function FindRow(ByVal pTable As ITable, ByVal sField As String, ByVal vValue As Object) As IRow
            For Each pRow As IRow In ReadRows(pTable)
                ' Values are compared as strings, so 3 and "3" match. The first matching row is
                ' returned, and Nothing if none matches.
                If CStr(pRow.Value(pTable.FindField(sField))) = CStr(vValue) Then Return pRow
            Next
            Return Nothing
        End Function

        Friend Function NextID(ByVal pTable As ITable, ByVal sField As String) As Integer
            Dim nMax As Integer = 0
            For Each pRow As IRow In ReadRows(pTable)
                ' IDs at or below 0 leave nMax at 0, so the result is never below 1.
                If CInt(pRow.Value(pTable.FindField(sField))) > nMax Then nMax = CInt(pRow.Value(pTable.FindField(sField)))
            Next
            Return nMax + 1
        End Function

        ' Inserts one row; names and values pair up.
        Friend Sub InsertRow(ByVal pTable As ITable, ByVal sNames() As String, ByVal vValues() As Object)
            ' Each name is looked up with FindField. vValues must have at least as many entries as
            ' sNames.
            Dim pBuf As IRowBuffer = pTable.CreateRowBuffer
            For i As Integer = 0 To sNames.Length - 1
                pBuf.Value(pTable.FindField(sNames(i))) = vValues(i)
            Next
            ' Each call opens its own buffered insert cursor. Flush writes the buffered row before
            ' the cursor goes out of scope.
            Dim pCursor As ICursor = pTable.Insert(True)
            pCursor.InsertRow(pBuf)
            pCursor.Flush()
        End Sub

        Friend Sub DeleteRows(ByVal pTable As ITable, ByVal sField As String, ByVal vValue As Object)
            Dim pCursor As ICursor = pTable.Update(Nothing, False)
            Dim pRow As IRow = pCursor.NextRow
            Do Until pRow Is Nothing
                ' Values are compared as strings, the same as in FindRow. DeleteRow removes the
                ' row the cursor is currently on.
                If CStr(pRow.Value(pTable.FindField(sField))) = CStr(vValue) Then pCursor.DeleteRow()
                pRow = pCursor.NextRow
            Loop
            pCursor.Flush()
        End Sub

        Friend Function IsNumber(ByVal pField As IField) As Boolean
            ' Only these four types count as numbers. OID, text and date fields return False and
            ' so never appear in the universe, target or statistics lists.
            Select Case pField.Type
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeSingle
                    Return True
            End Select
            Return False
        End Function

        ' The workspace's feature classes and tables other than its own DX_ tables.
        Friend Function TableNames(ByVal pWS As IFeatureWorkspace) As String()
            Dim names As New List(Of String)
            For Each eType As esriDatasetType In New esriDatasetType() {esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable}
                Dim pEnum As IEnumDatasetName = CType(pWS, IWorkspace).DatasetNames(eType)
                Dim pName As IDatasetName = pEnum.Next
                Do Until pName Is Nothing
                    ' The DX_ prefix test ignores case, so "dx_sa" is left out too. Feature
                    ' classes are listed before tables.
                    If Not pName.Name.StartsWith("DX_", StringComparison.OrdinalIgnoreCase) Then names.Add(pName.Name)
                    pName = pEnum.Next
                Loop
            Next
            Return names.ToArray()
        End Function

        ' Fields from (name, esriFieldType value, length) triples.
        Friend Function NewFields(ByVal vDefs() As Object) As IFields
            Dim pFields As IFieldsEdit = New Fields
            ' The index steps by 3 through name, type and length. {"SG_ID", 1, 4, "SG_P_ID", 1, 4}
            ' yields two fields.
            For i As Integer = 0 To vDefs.Length - 1 Step 3
                Dim pField As IFieldEdit = New Field
                ' The values are Object, so these assignments rely on VB's implicit conversion to
                ' the property types.
                pField.Name_2 = vDefs(i)
                pField.Type_2 = vDefs(i + 1)
                pField.Length = vDefs(i + 2)
                pFields.AddField(pField)
            Next
            Return pFields
        End Function

        ' "id: name" items for a DX_SG or DX_SA list.
        Friend Function SourceItems(ByVal pWS As IFeatureWorkspace, ByVal sTable As String, ByVal sPrefix As String) As List(Of String)
            Dim items As New List(Of String)
            Dim pTable As ITable = pWS.OpenTable(sTable)
            For Each pRow As IRow In ReadRows(pTable)
                ' The item text looks like "2: blocks", which ItemID turns back into 2.
                items.Add(pRow.Value(pTable.FindField(sPrefix & "_NAME_ID")) & ": " & pRow.Value(pTable.FindField(sPrefix & "_NAME")))
            Next
            Return items
        End Function

        Friend Function ItemID(ByVal sItem As String) As Integer
            ' Only the text before the first colon is read, so a name that contains colons does
            ' not disturb the ID.
            Return CInt(Split(sItem, ":")(0))
        End Function

    End Module

End Namespace
