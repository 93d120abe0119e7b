// Stand-in for the host API namespace ESRI.ArcGIS.Geodatabase.

namespace ESRI.ArcGIS.Geodatabase
{
    public class DataStatistics { }
    public class EnumFeatureGeometry { }
    public class EnumFeatureGeometryClass : EnumFeatureGeometry { }
    public class FeatureClassName { }
    public class FeatureDataConverter { }
    public class Field { }
    public class FieldChecker { }
    public class FieldClass : Field { }
    public class Fields { }
    public class FieldsClass : Fields { }
    public interface IClass { }
    public interface IClassSchemaEdit { }
    public interface ICursor { }
    public interface IDataStatistics { }
    public interface IDataset { }
    public interface IDatasetName { }
    public interface IEnumDatasetName { }
    public interface IEnumFieldError { }
    public interface IEnumGeometryBind { }
    public interface IFeature { }
    public interface IFeatureBuffer { }
    public interface IFeatureClass { }
    public interface IFeatureClassName { }
    public interface IFeatureCursor { }
    public interface IFeatureDataConverter { }
    public interface IFeatureDraw { }
    public interface IFeatureWorkspace { }
    public interface IFeatureWorkspaceManage { }
    public interface IField { }
    public interface IFieldChecker { }
    public interface IFieldEdit { }
    public interface IFields { }
    public interface IFieldsEdit { }
    public interface IGPMessages { }
    public interface IGeoDataset { }
    public interface IMemoryRelationshipClassFactory { }
    public interface IObject { }
    public interface IObjectClass { }
    public interface IObjectClassDescription { }
    public interface IQueryDef { }
    public interface IQueryFilter { }
    public interface IRelQueryTable { }
    public interface IRelationshipClass { }
    public interface IRow { }
    public interface IRowBuffer { }
    public interface ISQLPrivilege { }
    public interface ISchemaLock { }
    public interface IScratchWorkspaceFactory { }
    public interface IScratchWorkspaceFactory2 { }
    public interface ISelectionSet { }
    public interface ISpatialFilter { }
    public interface ITable { }
    public interface ITableName { }
    public interface IWorkspace { }
    public interface IWorkspace2 { }
    public interface IWorkspaceEdit { }
    public interface IWorkspaceFactory { }
    public interface IWorkspaceName { }
    public class MemoryRelationshipClassFactory { }
    public class ObjectClassDescription { }
    public class QueryFilter { }
    public class QueryFilterClass : QueryFilter { }
    public class SpatialFilter { }
    public class SpatialFilterClass : SpatialFilter { }
    public class TableName { }
    public class WorkspaceName { }
    public enum esriDatasetType { esriDTTable }
    public enum esriDrawStyle { esriDSInvalid }
    public enum esriFeatureType { esriFTSimple }
    public enum esriFieldType { esriFieldTypeBlob, esriFieldTypeGeometry, esriFieldTypeInteger, esriFieldTypeOID, esriFieldTypeString }
    public enum esriJoinType { esriLeftInnerJoin }
    public enum esriRelCardinality { esriRelCardinalityOneToMany }
    public enum esriSQLPrivilege { esriDeletePrivilege, esriInsertPrivilege, esriSelectPrivilege, esriUpdatePrivilege }
    public enum esriSelectionOption { esriSelectionOptionNormal }
    public enum esriSelectionType { esriSelectionTypeIDSet }
    public enum esriSpatialRelEnum { esriSpatialRelContains, esriSpatialRelIntersects, esriSpatialRelWithin }
}
