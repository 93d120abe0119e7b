// Stand-in for the host API namespace ESRI.ArcGIS.Geodatabase (workspaces, tables, feature classes, rows, cursors, filters).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.Geodatabase
{
    public enum esriDatasetType { esriDTFeatureClass = 5, esriDTTable = 10 }
    public enum esriDrawStyle { esriDSNormal = 0, esriDSInvalid = 3 }
    public enum esriFeatureType { esriFTSimple = 1 }
    public enum esriFieldType
    {
        esriFieldTypeSmallInteger = 0, esriFieldTypeInteger = 1, esriFieldTypeSingle = 2, esriFieldTypeDouble = 3,
        esriFieldTypeString = 4, esriFieldTypeDate = 5, esriFieldTypeOID = 6, esriFieldTypeGeometry = 7, esriFieldTypeBlob = 8
    }
    public enum esriJoinType { esriLeftInnerJoin = 0, esriLeftOuterJoin = 1 }
    public enum esriRelCardinality { esriRelCardinalityOneToOne = 1, esriRelCardinalityOneToMany = 2 }
    public enum esriSQLPrivilege { esriSelectPrivilege = 1, esriUpdatePrivilege = 2, esriInsertPrivilege = 4, esriDeletePrivilege = 8 }
    public enum esriSelectionOption { esriSelectionOptionNormal = 1, esriSelectionOptionOnlyOne = 2, esriSelectionOptionEmpty = 3 }
    public enum esriSelectionType { esriSelectionTypeIDSet = 1, esriSelectionTypeSnapshot = 2, esriSelectionTypeHybrid = 3 }
    public enum esriSpatialRelEnum { esriSpatialRelUndefined = 0, esriSpatialRelIntersects = 1, esriSpatialRelContains = 7, esriSpatialRelWithin = 8 }

    public interface IGPMessages { }
    public interface ISchemaLock { }
    public interface IRelationshipClass { }
    public interface IEnumFieldError { }

    public interface IField
    {
        string Name { get; }
        string AliasName { get; }
        esriFieldType Type { get; }
        int Length { get; }
    }

    public interface IFieldEdit : IField
    {
        new string Name { get; set; }
        new string AliasName { get; set; }
        new esriFieldType Type { get; set; }
        new int Length { get; set; }
        string Name_2 { set; }
        esriFieldType Type_2 { set; }
    }

    public class Field : IFieldEdit, IClone
    {
        private string m_alias;

        public string Name { get; set; }
        public esriFieldType Type { get; set; }
        public int Length { get; set; }
        public string Name_2 { set { Name = value; } }
        public esriFieldType Type_2 { set { Type = value; } }
        internal esriGeometryType GeometryType { get; set; }

        public string AliasName
        {
            get { return m_alias ?? Name; }
            set { m_alias = value; }
        }

        public IClone Clone() { return new Field { Name = Name, m_alias = m_alias, Type = Type, Length = Length, GeometryType = GeometryType }; }
    }

    public class FieldClass : Field { }

    public interface IFields
    {
        int FieldCount { get; }
        [IndexerName("Field")] IField this[int Index] { get; }
        int FindField(string Name);
    }

    public interface IFieldsEdit : IFields
    {
        new int FieldCount { get; set; }
        [IndexerName("Field")] new IField this[int Index] { get; set; }
        void AddField(IField Field);
    }

    public class Fields : IFieldsEdit, IClone
    {
        private readonly List<IField> m_fields = new List<IField>();

        public int FieldCount
        {
            get { return m_fields.Count; }
            set
            {
                while (m_fields.Count < value) m_fields.Add(null);
                if (m_fields.Count > value) m_fields.RemoveRange(value, m_fields.Count - value);
            }
        }

        [IndexerName("Field")]
        public IField this[int Index]
        {
            get { return m_fields[Index]; }
            set { m_fields[Index] = value; }
        }

        public void AddField(IField Field) { m_fields.Add(Field); }

        // A plain name also finds the one joined field <table>.<name> it stands for.
        public int FindField(string Name)
        {
            int i = m_fields.FindIndex(f => f != null && string.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase));
            if (i >= 0 || Name.Contains(".")) return i;
            var joined = m_fields.FindAll(f => f != null && f.Name.EndsWith("." + Name, StringComparison.OrdinalIgnoreCase));
            return joined.Count == 1 ? m_fields.IndexOf(joined[0]) : -1;
        }

        public IClone Clone()
        {
            var copy = new Fields();
            foreach (IField f in m_fields)
                copy.AddField(f is IClone c ? (IField)c.Clone() : f);
            return copy;
        }
    }

    public class FieldsClass : Fields { }

    public interface IQueryFilter
    {
        string WhereClause { get; set; }
        string SubFields { get; set; }
        [IndexerName("OutputSpatialReference")] ISpatialReference this[string FieldName] { get; set; }
        void AddField(string SubField);
    }

    public interface ISpatialFilter : IQueryFilter
    {
        IGeometry Geometry { get; set; }
        string GeometryField { get; set; }
        esriSpatialRelEnum SpatialRel { get; set; }
    }

    public class QueryFilter : IQueryFilter
    {
        private readonly Dictionary<string, ISpatialReference> m_outputSR = new Dictionary<string, ISpatialReference>(StringComparer.OrdinalIgnoreCase);

        public string WhereClause { get; set; } = "";
        public string SubFields { get; set; } = "*";

        [IndexerName("OutputSpatialReference")]
        public ISpatialReference this[string FieldName]
        {
            get { return m_outputSR.TryGetValue(FieldName, out var sr) ? sr : null; }
            set { m_outputSR[FieldName] = value; }
        }

        public void AddField(string SubField)
        {
            SubFields = string.IsNullOrEmpty(SubFields) || SubFields == "*" ? SubField : SubFields + "," + SubField;
        }
    }

    public class QueryFilterClass : QueryFilter { }

    public class SpatialFilter : QueryFilter, ISpatialFilter
    {
        public IGeometry Geometry { get; set; }
        public string GeometryField { get; set; }
        public esriSpatialRelEnum SpatialRel { get; set; }
    }

    public class SpatialFilterClass : SpatialFilter { }

    public interface IRowBuffer
    {
        IFields Fields { get; }
        [IndexerName("Value")] object this[int Index] { get; set; }
    }

    public interface IRow : IRowBuffer
    {
        int OID { get; }
        void Store();
        void Delete();
    }

    public interface IObject : IRow { }

    public interface IFeature : IObject
    {
        IGeometry Shape { get; set; }
        IGeometry ShapeCopy { get; }
        IEnvelope Extent { get; }
    }

    public interface IFeatureBuffer : IRowBuffer
    {
        IGeometry Shape { get; set; }
    }

    public interface ICursor
    {
        IRow NextRow();
        object InsertRow(IRowBuffer buffer);
        void UpdateRow(IRow Row);
        void DeleteRow();
        void Flush();
    }

    public interface IFeatureCursor
    {
        IFeature NextFeature();
        object InsertFeature(IFeatureBuffer buffer);
        void UpdateFeature(IFeature Feature);
        void Flush();
    }

    public interface IClass
    {
        IFields Fields { get; }
        int FindField(string Name);
        void AddField(IField Field);
        UID CLSID { get; }
        string OIDFieldName { get; }
    }

    public interface ITable : IClass
    {
        ICursor Search(IQueryFilter QueryFilter, bool Recycling);
        ICursor Update(IQueryFilter QueryFilter, bool Recycling);
        ICursor Insert(bool useBuffering);
        IRow CreateRow();
        IRowBuffer CreateRowBuffer();
        void DeleteSearchedRows(IQueryFilter QueryFilter);
        int RowCount(IQueryFilter QueryFilter);
    }

    public interface IObjectClass : IClass
    {
        string AliasName { get; }
    }

    public interface IFeatureClass : IObjectClass
    {
        esriGeometryType ShapeType { get; }
        IFeatureCursor Search(IQueryFilter filter, bool Recycling);
        IFeatureCursor Update(IQueryFilter filter, bool Recycling);
        IFeatureCursor Insert(bool useBuffering);
        IFeature CreateFeature();
        IFeatureBuffer CreateFeatureBuffer();
        int FeatureCount(IQueryFilter QueryFilter);
    }

    public interface IClassSchemaEdit
    {
        void AlterAliasName(string Name);
        void AlterModelName(string Name);
        void AlterClassExtensionCLSID(IUID ClassExtensionCLSID, object classExtensionProperties);
    }

    public interface IGeoDataset
    {
        ISpatialReference SpatialReference { get; }
    }

    public interface IDataset
    {
        string Name { get; }
        IName FullName { get; }
        IWorkspace Workspace { get; }
        bool CanDelete();
        void Delete();
    }

    public interface ISelectionSet
    {
        int Count { get; }
        void Search(IQueryFilter QueryFilter, bool Recycling, ref ICursor Cursor);
    }

    public interface IQueryDef
    {
        string Tables { get; set; }
        string SubFields { get; set; }
        string WhereClause { get; set; }
        ICursor Evaluate();
    }

    public interface IRelQueryTable
    {
        ITable SourceTable { get; }
        IRelationshipClass RelationshipClass { get; }
    }

    public interface IMemoryRelationshipClassFactory
    {
        IRelationshipClass Open(string Name, ITable OriginClass, string OriginPrimaryKey, ITable DestinationClass,
            string OriginForeignKey, string ForwardPathLabel, string BackwardPathLabel, esriRelCardinality Cardinality);
    }

    public class MemoryRelationshipClassFactory : IMemoryRelationshipClassFactory
    {
        public IRelationshipClass Open(string Name, ITable OriginClass, string OriginPrimaryKey, ITable DestinationClass,
            string OriginForeignKey, string ForwardPathLabel, string BackwardPathLabel, esriRelCardinality Cardinality)
        {
            // Only the name, the two tables and the two key fields are kept. The path labels and
            // Cardinality are ignored, and both tables must be this program's GdbTable, whereas
            // ArcObjects accepts any ITable and honours the cardinality.
            return new MemoryRelationshipClass
            {
                Name = Name, Origin = (GdbTable)OriginClass, OriginPrimaryKey = OriginPrimaryKey,
                Destination = (GdbTable)DestinationClass, OriginForeignKey = OriginForeignKey
            };
        }
    }

    public interface IWorkspace
    {
        string PathName { get; }
        IEnumDatasetName DatasetNames(esriDatasetType DatasetType);
    }

    public interface IWorkspace2
    {
        bool NameExists(esriDatasetType Type, string Name);
    }

    public interface IFeatureWorkspace
    {
        ITable OpenTable(string Name);
        IFeatureClass OpenFeatureClass(string Name);
        ITable CreateTable(string Name, IFields Fields, UID CLSID, UID EXTCLSID, string ConfigKeyword);
        IFeatureClass CreateFeatureClass(string Name, IFields Fields, UID CLSID, UID EXTCLSID, esriFeatureType FeatureType,
            string ShapeFieldName, string ConfigKeyword);
        IQueryDef CreateQueryDef();
    }

    public interface IFeatureWorkspaceManage
    {
        void DeleteByName(IDatasetName aName);
    }

    public interface IWorkspaceEdit
    {
        void StartEditing(bool withUndoRedo);
        void StopEditing(bool saveEdits);
        void StartEditOperation();
        void StopEditOperation();
        void AbortEditOperation();
        bool IsBeingEdited();
    }

    public interface IWorkspaceEdit2
    {
        bool IsInEditOperation { get; }
    }

    public interface ISQLPrivilege
    {
        void Grant(string Username, int Privileges, bool withGrant);
    }

    public interface IWorkspaceFactory
    {
        IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd);
        IWorkspace Open(IPropertySet ConnectionProperties, int hWnd);
        IWorkspace OpenFromFile(string fileName, int hWnd);
    }

    public interface IScratchWorkspaceFactory { }

    public interface IScratchWorkspaceFactory2 : IScratchWorkspaceFactory
    {
        IWorkspace DefaultScratchWorkspace { get; }
    }

    public interface IWorkspaceName
    {
        string PathName { get; set; }
        string WorkspaceFactoryProgID { get; set; }
    }

    public interface IDatasetName
    {
        string Name { get; set; }
        IWorkspaceName WorkspaceName { get; set; }
    }

    public interface ITableName { }
    public interface IFeatureClassName { }

    public interface IEnumDatasetName
    {
        IDatasetName Next();
        void Reset();
    }

    public class WorkspaceName : IWorkspaceName, IName
    {
        public string PathName { get; set; }
        /// <summary>
        /// WorkspaceFactoryProgID is stored but never used when the workspace is opened, unlike
        /// ArcObjects, where the name object opens its workspace through that factory.
        /// </summary>
        public string WorkspaceFactoryProgID { get; set; }

        // A shapefile workspace is a folder; the rest are SQLite files.
        public object Open() { return Workspace.OpenFile(PathName, false); }
    }

    public class TableName : ITableName, IDatasetName, IName
    {
        public string Name { get; set; }
        public IWorkspaceName WorkspaceName { get; set; }

        public object Open() { return ((Workspace)((IName)WorkspaceName).Open()).Open(Name); }
    }

    public class FeatureClassName : TableName, IFeatureClassName { }

    public interface IFieldChecker
    {
        void Validate(IFields Fields, ref IEnumFieldError Error, ref IFields FixedFields);
    }

    public class FieldChecker : IFieldChecker
    {
        public void Validate(IFields Fields, ref IEnumFieldError Error, ref IFields FixedFields)
        {
            // No field is checked or renamed in this stub: Error is always null and FixedFields is
            // just a clone of the input. The ArcObjects FieldChecker reports invalid names,
            // reserved words and types, and gives back fixed fields.
            Error = null;
            FixedFields = (IFields)((IClone)Fields).Clone();
        }
    }

    public interface IFeatureDataConverter
    {
        void ConvertFeatureClass(IFeatureClassName InputDatasetName, IQueryFilter InputQueryFilter, object OutputFDatasetName,
            IFeatureClassName OutputFClassName, object OutputGeometryDef, IFields OutputFields, string ConfigKey,
            int FlushInterval, int parentHWnd);
    }

    public class FeatureDataConverter : IFeatureDataConverter
    {
        /// <summary>
        /// Returns nothing, whereas ArcObjects returns the objects that failed to convert.
        /// OutputFDatasetName, OutputGeometryDef, FlushInterval and parentHWnd are ignored here.
        /// </summary>
        public void ConvertFeatureClass(IFeatureClassName InputDatasetName, IQueryFilter InputQueryFilter, object OutputFDatasetName,
            IFeatureClassName OutputFClassName, object OutputGeometryDef, IFields OutputFields, string ConfigKey,
            int FlushInterval, int parentHWnd)
        {
            var input = (GdbTable)((IName)InputDatasetName).Open();
            var ws = (Workspace)((IName)((IDatasetName)OutputFClassName).WorkspaceName).Open();
            var output = (GdbTable)ws.CreateFeatureClass(((IDatasetName)OutputFClassName).Name, OutputFields, null, null, esriFeatureType.esriFTSimple, null, ConfigKey);
            // Field by field in order: an output name may be cut (a shapefile's SHAPE_Length is SHAPE_Leng).
            foreach (var row in input.Rows(InputQueryFilter))
            {
                var values = new object[output.FieldList.FieldCount];
                Array.Copy(row.Values, values, row.Values.Length);
                output.InsertValues(values);
            }
            ws.Changed(output);
        }
    }

    public interface IObjectClassDescription
    {
        IFields RequiredFields { get; }
    }

    public class ObjectClassDescription : IObjectClassDescription
    {
        public IFields RequiredFields
        {
            get
            {
                var fields = new Fields();
                fields.AddField(new Field { Name = "OBJECTID", Type = esriFieldType.esriFieldTypeOID, Length = 4 });
                return fields;
            }
        }
    }

    public interface IDataStatistics
    {
        ICursor Cursor { set; }
        string Field { get; set; }
        int SampleRate { get; set; }
        bool SimpleStats { get; set; }
        int UniqueValueCount { get; }
        IEnumerator UniqueValues { get; }
    }

    public class DataStatistics : IDataStatistics
    {
        private ICursor m_cursor;
        private List<object> m_values;

        public string Field { get; set; }
        /// <summary>
        /// SampleRate and SimpleStats are stored but never read, so every row of the cursor is
        /// counted. The cursor is drained on the first read of UniqueValueCount or UniqueValues,
        /// and that result is reused until Cursor is set again.
        /// </summary>
        public int SampleRate { get; set; }
        public bool SimpleStats { get; set; }
        public int UniqueValueCount { get { return Values().Count; } }
        public IEnumerator UniqueValues { get { return new ValueEnum(Values()); } }

        public ICursor Cursor
        {
            set
            {
                m_cursor = value;
                m_values = null;
            }
        }

        // The field's distinct values over the cursor's rows, nulls left out, in sorted order.
        private List<object> Values()
        {
            if (m_values != null) return m_values;
            var values = new SortedSet<object>(Comparer<object>.Create((a, b) => Comparer.DefaultInvariant.Compare(a, b)));
            for (IRow row = m_cursor.NextRow(); row != null; row = m_cursor.NextRow())
            {
                object v = row[row.Fields.FindField(Field)];
                if (!(v is DBNull)) values.Add(v);
            }
            return m_values = values.ToList();
        }
    }

    public interface IEnumGeometryBind
    {
        void BindGeometrySource(IQueryFilter outputFilter, object Source);
    }

    public class EnumFeatureGeometry : IEnumGeometryBind, IEnumGeometry
    {
        private List<IGeometry> m_shapes = new List<IGeometry>();
        private int m_next;

        // Source is a selection set or a feature class; the shapes of its rows that pass the filter are gone through.
        public void BindGeometrySource(IQueryFilter outputFilter, object Source)
        {
            var rows = Source is SelectionSet set ? set.Rows(outputFilter) : ((GdbTable)Source).Rows(outputFilter);
            m_shapes = rows.Select(r => r.Shape).Where(s => s != null).ToList();
            m_next = 0;
        }

        public IGeometry Next() { return m_next < m_shapes.Count ? m_shapes[m_next++] : null; }
        public void Reset() { m_next = 0; }
    }

    public class EnumFeatureGeometryClass : EnumFeatureGeometry { }

    public interface IFeatureDraw
    {
        void Draw(esriDrawPhase drawPhase, IDisplay Display, ISymbol Symbol, bool symbolInstalled, IGeometry Geometry, esriDrawStyle DrawStyle);
    }
}
