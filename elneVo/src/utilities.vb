' Collects helpers for file paths, ArcGIS tables and joins, and district naming. SplitPath feeds
' GetDXMFolder, which derives and creates a folder beside a source file, and CreateNewTable builds
' a geodatabase table from a field definition list. JoinTables and ClearJoinTable add and remove
' an in-memory join on a standalone table, and ConvertToRelativePath rewrites a local drive path
' as a share path on this machine.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports esriDistGensag
Imports System.IO

Module Utilities
    Private Const c_sModuleFileName As String = "C:\Prjs\AIDistricting\Source\DatabaseManager\dbmdist\Utilities.bas"

    ''' <summary>
    ''' Turns forward slashes into backslashes and splits on backslashes; every segment but the last
    ''' is appended to sFileFolder, so callers must pass it in empty or as Nothing. E.g.
    ''' "C:\data/parcels.shp" gives folder "C:\data" and base "parcels". Without bWithExt the base
    ''' is cut at its first dot, so "a.b.shp" gives "a".
    ''' </summary>
    Public Sub SplitPath(ByVal sFilePath As String, ByRef sFileFolder As String, ByRef sBaseName As String, ByVal bWithExt As Boolean)
        Dim asPaths() As String
        Dim lId, lUbnd As Short
        Dim aNames() As String
        asPaths = Split(Replace(sFilePath, "/", "\"), "\")
        lUbnd = UBound(asPaths)
        For lId = 0 To lUbnd
            If lId < lUbnd Then
                sFileFolder = sFileFolder & asPaths(lId)
                If lId < lUbnd - 1 Then sFileFolder = sFileFolder & "\"
            End If
        Next lId
        sBaseName = asPaths(lUbnd)
        If bWithExt = False Then
            aNames = Split(sBaseName, ".")
            sBaseName = aNames(0)
        End If
    End Sub

    Public Function GetDXMFolder(ByVal sPath As String) As String
        Dim sFolderPath As String = Nothing
        Dim sFileDBBase As String = Nothing

        SplitPath(sPath, sFolderPath, sFileDBBase, False)
        ' Assumes the input parameter refers to a "ShapeFilePath", thus the next line
        sFileDBBase = sFileDBBase & g_sDXMSuffix
        ' For "C:\data\parcels.shp" the result is C:\data\ combined with parcels plus
        ' g_sDXMSuffix. The folder is created when it is absent, so callers can write into the
        ' returned path directly.
        If Not sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "\"
        End If
        Dim sDXMFolderPath As String = Path.Combine(sFolderPath, sFileDBBase)
        If Not Directory.Exists(sDXMFolderPath) Then
            Directory.CreateDirectory(sDXMFolderPath)
        End If
        Return sDXMFolderPath
    End Function

    ''' <summary>
    ''' Builds the field collection from pFldDef, whose current-item cursor is reset first and
    ''' advanced once per field, so each pass reads the next definition. Any failure shows a message
    ''' box, and the caller gets no error back.
    ''' </summary>
    Public Sub CreateNewTable(ByVal sName As String, ByRef pFeatWorkspace As IFeatureWorkspace, ByRef pFldDef As FieldDefs)
        On Error GoTo ErrHandler
        Dim pTable As ITable
        Dim pField As IField
        Dim pFields As IFields
        Dim i As Short
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit

        pFields = New Fields
        pFieldsEdit = pFields
        pFieldsEdit.FieldCount = pFldDef.Count()
        pFldDef.reset()
        For i = 0 To pFldDef.Count - 1
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Name = pFldDef.FldName
                .Type = pFldDef.FldType
                ' Only type code 4 takes a length from the definition; other field types keep the
                ' default length.
                If pFldDef.FldType = 4 Then .Length = pFldDef.FldLength
            End With
            pFieldsEdit.Field(i) = pField
            pFldDef.nextItem()
        Next i

        ' Create the new table.
        pTable = pFeatWorkspace.CreateTable(sName, pFields, Nothing, Nothing, "")

        'Clean up references
        pTable = Nothing
        pField = Nothing
        pFields = Nothing
        pFieldEdit = Nothing
        pFieldsEdit = Nothing

        Exit Sub
ErrHandler: MsgBox("Error in CreateNewTable. Error number: " & Err.Number & " Description: " & Err.Description, vbInformation, "Create New Table")
    End Sub

    ''' <summary>
    ''' UCase makes matching case-insensitive, e.g. "ward" gives "W" and "cd" gives "CD"; any
    ''' unlisted caption, including an empty one, gives "D".
    ''' </summary>
    Public Function DistNamePrefix(ByVal sCaption As String) As String
        sCaption = UCase(sCaption)
        Select Case sCaption
            Case "DISTRICT"
                DistNamePrefix = "D"
            Case "WARD"
                DistNamePrefix = "W"
            Case "PRECINCT"
                DistNamePrefix = "P"
            Case "REGION"
                DistNamePrefix = "R"
            Case "AD"
                DistNamePrefix = "AD"
            Case "CD"
                DistNamePrefix = "CD"
            Case "ED"
                DistNamePrefix = "ED"
            Case "SD"
                DistNamePrefix = "SD"
            Case Else
                DistNamePrefix = "D"
        End Select
    End Function

    ''' <summary>
    ''' Opens an in-memory one-to-many relationship class from pTableJoinFrom's sJoinKeyFrom field
    ''' to sJoinKeyTo on the standalone table's own table, then attaches it to the standalone table
    ''' as a left inner join. Errors are shown in a message box rather than raised.
    ''' </summary>
    Public Sub JoinTables(ByRef pTableJoinFrom As ITable, ByVal sJoinKeyFrom As String, _
            ByRef pStandAloneTable As IStandaloneTable, ByVal sJoinKeyTo As String)
        Try

            Dim pMemoryRelFact As IMemoryRelationshipClassFactory
            Dim pDestTable As ITable
            Dim pRelClass As IRelationshipClass
            Dim pDisplayRelClass As IDisplayRelationshipClass
            pMemoryRelFact = New MemoryRelationshipClassFactory
            pDestTable = pStandAloneTable.Table
            pRelClass = pMemoryRelFact.Open("DX_TempJoin", pTableJoinFrom, sJoinKeyFrom, pDestTable, sJoinKeyTo, "Forward", "Backward", esriRelCardinality.esriRelCardinalityOneToMany)
            pDisplayRelClass = pStandAloneTable
            pDisplayRelClass.DisplayRelationshipClass(pRelClass, esriJoinType.esriLeftInnerJoin)

            pMemoryRelFact = Nothing
            pDestTable = Nothing
            pRelClass = Nothing
            pDisplayRelClass = Nothing

        Catch ex As Exception
            MsgBox(Err.Number & " " & Err.Description)
        End Try

    End Sub

    Public Sub ClearJoinTable(ByRef pStandAloneTable As IStandaloneTable)
        Try
            Dim pDisplayRelClass As IDisplayRelationshipClass
            pDisplayRelClass = pStandAloneTable
            ' Passing Nothing as the relationship class removes the join that JoinTables set up.
            pDisplayRelClass.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftInnerJoin)
            pDisplayRelClass = Nothing
        Catch ex As Exception
            MsgBox(Err.Number & " " & Err.Description)
        End Try
    End Sub

#Region "Path Routines"
    ' This path converter assumes that a drive mapped shared folder exists
    Public Function ConvertToRelativePath(ByVal sPath As String) As String

        Const FILE_COLON As String = ":"
        Const FIXED_DRIVE_CONVERSION As String = "$"

        Dim sServer As String = System.Environment.MachineName
        Dim sRelativePath As String = Nothing
        Dim iPosColon As Integer
        Dim fixedDissolvedPath As String

        ' Only the first colon counts; a path without one, such as a path already in UNC form,
        ' comes back unchanged.
        iPosColon = sPath.IndexOf(FILE_COLON) ' Looking for the drive letter
        If iPosColon < 0 Then
            Return sPath
        End If

        ' The colon becomes a dollar sign naming the drive's share, so on a machine named SRV the
        ' path "C:\data\x.shp" becomes "\\SRV\C$\data\x.shp".
        fixedDissolvedPath = sPath.Substring(0, iPosColon) & FIXED_DRIVE_CONVERSION & sPath.Substring(iPosColon + FILE_COLON.Length)

        sRelativePath = "\\" & sServer & "\" & fixedDissolvedPath

        Return sRelativePath

    End Function

#End Region

End Module
