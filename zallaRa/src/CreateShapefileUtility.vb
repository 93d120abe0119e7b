' Builds the exported shapefile in two steps that the Create Shapefile command calls in order.
' CreateShapefile copies an input feature class into a named shapefile inside a folder and opens
' it. AddFields then widens that shapefile's schema with the columns of a statistics table. It
' fills them for each feature from the stats row whose first column equals the feature's DIST_ID.
' FieldNameExists supports renaming long column names during AddFields.
Imports System.Runtime.InteropServices

Friend Class CreateShapefileUtility

    Public Function CreateShapefile(ByRef pInputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                    ByVal sOutputPath As String, ByVal sOutputName As String) _
                                    As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' The target is described by name objects: a shapefile workspace at sOutputPath and a
        ' feature class named sOutputName inside it.
        Dim pWSN As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        pWSN = New ESRI.ArcGIS.Geodatabase.WorkspaceName
        Dim dsn As ESRI.ArcGIS.Geodatabase.IDatasetName
        pWSN.PathName = sOutputPath
        pWSN.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"

        dsn = New ESRI.ArcGIS.Geodatabase.FeatureClassName
        dsn.Name = sOutputName
        dsn.WorkspaceName = pWSN

        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFields = pInputFC.Fields

        Dim fChecker As ESRI.ArcGIS.Geodatabase.IFieldChecker
        fChecker = New ESRI.ArcGIS.Geodatabase.FieldChecker
        Dim outputFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim eFieldError As ESRI.ArcGIS.Geodatabase.IEnumFieldError

        ' The field checker returns an adjusted copy of the input fields in outputFields, and that
        ' copy, not the input schema, defines the output columns.
        fChecker.Validate(pFields, eFieldError, outputFields)

        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        pDS = pInputFC
        Dim featureClassName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
        featureClassName = CType(pDS.FullName, ESRI.ArcGIS.Geodatabase.IFeatureClassName)
        Dim fdc As ESRI.ArcGIS.Geodatabase.IFeatureDataConverter
        fdc = New ESRI.ArcGIS.Geodatabase.FeatureDataConverter
        ' With no query filter every input feature is copied; 1000 is the flush interval, the
        ' number of features written between commits.
        fdc.ConvertFeatureClass(featureClassName, Nothing, Nothing, dsn, Nothing, outputFields, "", 1000, 0)

        Dim pName As ESRI.ArcGIS.esriSystem.IName
        pName = dsn
        ' Opening the output name object returns the newly written feature class to the caller.
        CreateShapefile = pName.Open

        pName = Nothing
        dsn = Nothing
        pWSN = Nothing
        featureClassName = Nothing
        pDS = Nothing
        fdc = Nothing
        fChecker = Nothing
        eFieldError = Nothing
        pFields = Nothing
        outputFields = Nothing

    End Function

    Public Sub AddFields(ByRef pShapefile As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef pSourceTable As ESRI.ArcGIS.Geodatabase.ITable)
        'new fields: 
        'LongName, ShortName, Population, Deviation
        'and others


        Dim lIDFieldIndex As Integer
        ' intFieldNum is read before any field is added, so it marks the index where the appended
        ' stats columns begin.
        lIDFieldIndex = pShapefile.FindField("DIST_ID")
        Dim intFieldNum As Integer
        intFieldNum = pShapefile.Fields.FieldCount

        Dim pPlanStatsFields As ESRI.ArcGIS.Geodatabase.IFields
        pPlanStatsFields = pSourceTable.Fields
        Dim strIDField As String
        ' Column 0 of the stats table is used as the ID in the lookup query and is not copied;
        ' only columns 1 onward are appended.
        strIDField = pPlanStatsFields.Field(0).Name


        Dim bolCheck As Boolean

        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        Dim pField As ESRI.ArcGIS.Geodatabase.IField

        Dim i As Integer
        'add fields to shapefile schema
        'Users might add more fields to the stats table after the default fields
        For i = 1 To pPlanStatsFields.FieldCount - 1
            ' Any column whose name ends in _DEV, in any letter case, is added as DX_DEV with the
            ' same type.
            If UCase(Right(pPlanStatsFields.Field(i).Name, 4)) = "_DEV" Then
                pField = New ESRI.ArcGIS.Geodatabase.Field
                pFieldEdit = pField
                With pFieldEdit
                    .Name = "DX_DEV"
                    .Type = pPlanStatsFields.Field(i).Type
                End With
                pShapefile.AddField(pField)
            Else
                ' Shapefile field names hold at most ten characters, so longer names are cut. If
                ' the cut name clashes with a stats column or an existing shapefile field, nine
                ' characters plus 1 are used. Example: POPULATION_TOTAL becomes POPULATION, or
                ' POPULATIO1 on a clash.
                If Len(pPlanStatsFields.Field(i).Name) > 10 Then
                    pField = New ESRI.ArcGIS.Geodatabase.Field
                    pFieldEdit = pField
                    With pFieldEdit
                        Dim strName As String
                        Dim newName As String
                        strName = Left(pPlanStatsFields.Field(i).Name, 10)
                        bolCheck = FieldNameExists(strName, pPlanStatsFields) Or pShapefile.FindField(strName) >= 0
                        If bolCheck Then
                            newName = Left(pPlanStatsFields.Field(i).Name, 9)
                            newName = newName + "1"
                            .Name = newName
                        Else
                            .Name = strName
                        End If
                        .Type = pPlanStatsFields.Field(i).Type
                        If pPlanStatsFields.Field(i).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                            .Length = pPlanStatsFields.Field(i).Length
                        End If
                    End With
                    pShapefile.AddField(pField)
                Else
                    pShapefile.AddField(pPlanStatsFields.Field(i))
                End If
            End If
        Next

        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        ' An update cursor with no filter visits every feature; changed values are written back
        ' through UpdateFeature.
        pFeatCur = pShapefile.Update(Nothing, False)
        Dim pFeatBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
        pFeatBuf = pFeatCur.NextFeature
        Dim pQueryFilt As ESRI.ArcGIS.Geodatabase.IQueryFilter
        pQueryFilt = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pQueryFilt.SubFields = "*"

        Dim pAttCur As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IRow

        Dim k As Integer
        While Not pFeatBuf Is Nothing
            ' The DIST_ID value is appended without quotes, so the query compares it as a number
            ' against the stats ID column.
            pQueryFilt.WhereClause = strIDField & " = " & pFeatBuf.Value(lIDFieldIndex)
            ' The previous search cursor is released before a new one is opened for each feature.
            If Not pAttCur Is Nothing Then Marshal.FinalReleaseComObject(pAttCur)
            pAttCur = pSourceTable.Search(pQueryFilt, False)
            ' Only the first matching stats row is used; a feature with no matching row is left as
            ' it is.
            pFeat = pAttCur.NextRow
            If Not pFeat Is Nothing Then
                For k = 1 To pFeat.Fields.FieldCount - 1
                    ' Stats column k maps to shapefile field k + intFieldNum - 1: with 5 original
                    ' fields, column 1 lands at index 5, the first appended field. The mapping
                    ' depends on each stats column from 1 onward having added exactly one field at
                    ' the end, in the same order.
                    pFeatBuf.Value(k + (intFieldNum - 1)) = pFeat.Value(k)
                Next
                pFeatCur.UpdateFeature(pFeatBuf)
            End If
            pFeatBuf = pFeatCur.NextFeature
        End While

        'clean up
        If Not pFeatCur Is Nothing Then Marshal.FinalReleaseComObject(pFeatCur)
        If Not pAttCur Is Nothing Then Marshal.FinalReleaseComObject(pAttCur)

        pFeatBuf = Nothing
        pFeat = Nothing
        pAttCur = Nothing
        pQueryFilt = Nothing
        pFeatCur = Nothing
        pPlanStatsFields = Nothing

    End Sub


    ''' <summary>
    ''' Case-sensitive match against the field names from index 1 on; field 0 is never compared.
    ''' </summary>
    Private Function FieldNameExists(ByVal originalName As String, ByVal pFields As ESRI.ArcGIS.Geodatabase.Fields) As Boolean
        Dim i As Integer
        FieldNameExists = False
        For i = 1 To pFields.FieldCount - 1
            If pFields.Field(i).Name.Equals(originalName) Then
                FieldNameExists = True
                Exit For
            End If
        Next i
    End Function

End Class
