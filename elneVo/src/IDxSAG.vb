Imports ESRI.ArcGIS.Geodatabase

Namespace Global.esriDistGensag

    ''' <summary>
    ''' What a source geography and a source attribute set share; both objects are cast to it.
    ''' </summary>
    Public Interface IDxSAG
        Property ID() As Integer
        Property Name() As String
        Property SourceType() As String
        Property Description() As String
        Property State() As String
        Property Year() As Integer
        Property TableName() As String
        Property ColumnName() As String
    End Interface

    ''' <summary>
    ''' A source geography: its cross-reference tables, parent link, summary level and the selected units.
    ''' </summary>
    Public Interface IDxSourceGeography
        Property XrefTable() As String
        Property PcxTable() As String
        Property LorxTable() As String
        Property IsSingleParent() As Boolean
        Property ParentWhereClause() As String
        Property ParentSgId() As Integer
        Property SumLevel() As Integer
        Property SelectionSet() As ICursor
    End Interface

    ''' <summary>
    ''' A source attribute set: its universe column and the tables of its variable sets and definitions.
    ''' </summary>
    Public Interface IDxSourceAttributes
        Property UniverseColumn() As String
        Property VarSetsTable() As String
        Property VarDefsTable() As String
    End Interface

End Namespace
