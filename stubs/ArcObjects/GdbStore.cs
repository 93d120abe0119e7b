// Stand-in for the geodatabase store: workspaces, tables, rows, cursors, joins and selections on a SQLite file (Mono.Data.Sqlite).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geometry;
using Mono.Data.Sqlite;

namespace ESRI.ArcGIS.Geodatabase
{
    // A personal geodatabase: one SQLite file; feature classes are listed with their shape field and type in GDB_ShapeInfo.
    public class Workspace : IWorkspace, IWorkspace2, IFeatureWorkspace, IFeatureWorkspaceManage, IWorkspaceEdit, IWorkspaceEdit2, IDataset
    {
        internal const string AccessProgID = "esriDataSourcesGDB.AccessWorkspaceFactory.1";
        private static readonly Dictionary<string, Workspace> s_open = new Dictionary<string, Workspace>();

        internal readonly SqliteConnection Cn;
        internal readonly string ProgID;
        private readonly Dictionary<string, string> m_attached = new Dictionary<string, string>();
        private SqliteTransaction m_edit;

        public string PathName { get; }

        protected Workspace(string path, string connectionPath, string progID)
        {
            PathName = path;
            ProgID = progID;
            Cn = new SqliteConnection("Data Source=" + connectionPath);
            Cn.Open();
            Exec("PRAGMA busy_timeout = 10000");
            Exec("CREATE TABLE IF NOT EXISTS GDB_ShapeInfo (TableName TEXT PRIMARY KEY COLLATE NOCASE, ShapeField TEXT, ShapeType INTEGER, AliasName TEXT)");
        }

        internal static string FullPath(string path)
        {
            if (Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            return Path.GetFullPath(path);
        }

        // Opens the SQLite file at path (made when create is set); the same path gives the same workspace.
        internal static Workspace OpenFile(string path, bool create)
        {
            path = FullPath(path);
            lock (s_open)
            {
                Workspace ws;
                if (s_open.TryGetValue(path, out ws)) return ws;
                if (Directory.Exists(path)) return Shared(path, () => new ShapefileWorkspace(path));
                if (!create && !File.Exists(path)) throw new FileNotFoundException("Workspace not found: " + path, path);
                return Shared(path, () => new Workspace(path, path, AccessProgID));
            }
        }

        internal static Workspace Shared(string key, Func<Workspace> make)
        {
            lock (s_open)
            {
                Workspace ws;
                if (!s_open.TryGetValue(key, out ws)) s_open[key] = ws = make();
                return ws;
            }
        }

        internal SqliteCommand Command(string sql, params object[] args)
        {
            var cmd = new SqliteCommand(sql, Cn);
            for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
            return cmd;
        }

        internal int Exec(string sql, params object[] args)
        {
            using (var cmd = Command(sql, args)) return cmd.ExecuteNonQuery();
        }

        internal object Scalar(string sql, params object[] args)
        {
            using (var cmd = Command(sql, args)) return cmd.ExecuteScalar();
        }

        // The schema name under which another workspace's file is attached to this connection.
        internal string Attach(Workspace other)
        {
            if (other == this) return "main";
            string alias;
            if (!m_attached.TryGetValue(other.PathName, out alias))
            {
                alias = "ws" + (m_attached.Count + 1);
                Exec("ATTACH DATABASE @p0 AS " + alias, other.PathName);
                m_attached[other.PathName] = alias;
            }
            return alias;
        }

        internal virtual void Load(string name) { }

        // Called after rows or fields of a table changed (a shapefile is written back then).
        internal virtual void Changed(GdbTable table) { }

        internal bool Exists(string name)
        {
            Load(name);
            return Convert.ToInt64(Scalar("SELECT count(*) FROM sqlite_master WHERE type IN ('table','view') AND name = @p0 COLLATE NOCASE", name)) > 0;
        }

        internal bool IsFeatureClass(string name)
        {
            return Convert.ToInt64(Scalar("SELECT count(*) FROM GDB_ShapeInfo WHERE TableName = @p0", name)) > 0;
        }

        public ITable OpenTable(string Name) { return Open(Name); }

        public IFeatureClass OpenFeatureClass(string Name)
        {
            var table = Open(Name);
            if (table.ShapeIndex < 0) throw new ArgumentException("Not a feature class: " + Name);
            return table;
        }

        internal GdbTable Open(string name)
        {
            name = TableName(name);
            if (!Exists(name)) throw new ArgumentException("Table not found: " + name);
            return new GdbTable(this, name);
        }

        protected virtual string TableName(string name) { return name; }

        public ITable CreateTable(string Name, IFields Fields, UID CLSID, UID EXTCLSID, string ConfigKeyword)
        {
            // The CLSID, EXTCLSID and ConfigKeyword arguments are ignored in this stub, whereas
            // ArcObjects uses them for the new table's behavior and storage.
            return Create(TableName(Name), Fields, null);
        }

        public IFeatureClass CreateFeatureClass(string Name, IFields Fields, UID CLSID, UID EXTCLSID, esriFeatureType FeatureType,
            string ShapeFieldName, string ConfigKeyword)
        {
            // This stub also ignores CLSID, EXTCLSID, FeatureType and ConfigKeyword, whereas
            // ArcObjects honors them; the geometry type comes only from the geometry field's
            // definition.
            return Create(TableName(Name), Fields, ShapeFieldName);
        }

        internal GdbTable Create(string name, IFields fields, string shapeField, bool write = true)
        {
            var cols = new List<string>();
            esriGeometryType shapeType = esriGeometryType.esriGeometryPolygon;
            for (int i = 0; i < fields.FieldCount; i++)
            {
                IField f = fields[i];
                cols.Add(Sql.Q(FieldName(f.Name)) + " " + GdbTable.SqlType(f));
                if (f.Type == esriFieldType.esriFieldTypeGeometry)
                {
                    if (string.IsNullOrEmpty(shapeField)) shapeField = f.Name;
                    if (f is Field fd && fd.GeometryType != esriGeometryType.esriGeometryNull) shapeType = fd.GeometryType;
                }
            }
            // A polygon feature class of a personal geodatabase carries its shape's length and area.
            if (ProgID == AccessProgID && !string.IsNullOrEmpty(shapeField) && shapeType == esriGeometryType.esriGeometryPolygon && fields.FindField("SHAPE_Area") < 0)
                cols.Add("\"SHAPE_Length\" DOUBLE, \"SHAPE_Area\" DOUBLE");
            Exec("CREATE TABLE " + Sql.Q(name) + " (" + string.Join(", ", cols) + ")");
            if (!string.IsNullOrEmpty(shapeField))
                Exec("INSERT OR REPLACE INTO GDB_ShapeInfo (TableName, ShapeField, ShapeType) VALUES (@p0, @p1, @p2)", name, FieldName(shapeField), (int)shapeType);
            var table = new GdbTable(this, name);
            if (write) Changed(table);
            return table;
        }

        internal virtual string FieldName(string name) { return name; }

        internal virtual void Drop(string name)
        {
            Exec("DROP TABLE IF EXISTS " + Sql.Q(name));
            Exec("DELETE FROM GDB_ShapeInfo WHERE TableName = @p0", name);
        }

        public IQueryDef CreateQueryDef() { return new QueryDef(this); }

        public void DeleteByName(IDatasetName aName) { Drop(TableName(aName.Name)); }

        public bool NameExists(esriDatasetType Type, string Name)
        {
            Name = TableName(Name);
            return Exists(Name) && (Type != esriDatasetType.esriDTFeatureClass || IsFeatureClass(Name));
        }

        public virtual IEnumDatasetName DatasetNames(esriDatasetType DatasetType)
        {
            var names = new List<IDatasetName>();
            using (var cmd = Command("SELECT name, (SELECT count(*) FROM GDB_ShapeInfo WHERE TableName = name) FROM sqlite_master " +
                                     "WHERE type = 'table' AND name NOT LIKE 'sqlite_%' AND name <> 'GDB_ShapeInfo' ORDER BY name"))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    bool fc = reader.GetInt64(1) > 0;
                    if (fc != (DatasetType == esriDatasetType.esriDTFeatureClass)) continue;
                    TableName n = fc ? new FeatureClassName() : new TableName();
                    n.Name = reader.GetString(0);
                    n.WorkspaceName = (IWorkspaceName)FullName;
                    names.Add(n);
                }
            return new DatasetNameEnum(names);
        }

        // An edit session is a transaction; an edit operation a savepoint inside it.
        public void StartEditing(bool withUndoRedo) { if (m_edit == null) m_edit = Cn.BeginTransaction(); }

        public void StopEditing(bool saveEdits)
        {
            if (m_edit == null) return;
            if (saveEdits) m_edit.Commit(); else m_edit.Rollback();
            m_edit = null;
            IsInEditOperation = false;
        }

        public void StartEditOperation() { if (m_edit != null) { Exec("SAVEPOINT edit_operation"); IsInEditOperation = true; } }

        public void StopEditOperation() { if (IsInEditOperation) Exec("RELEASE SAVEPOINT edit_operation"); IsInEditOperation = false; }

        public void AbortEditOperation() { if (IsInEditOperation) Exec("ROLLBACK TO SAVEPOINT edit_operation; RELEASE SAVEPOINT edit_operation"); IsInEditOperation = false; }

        public bool IsInEditOperation { get; private set; }

        public bool IsBeingEdited() { return m_edit != null; }

        public string Name { get { return Path.GetFileName(PathName); } }
        public IName FullName { get { return new WorkspaceName { PathName = PathName, WorkspaceFactoryProgID = ProgID }; } }
        IWorkspace IDataset.Workspace { get { return this; } }
        public bool CanDelete() { return false; }
        public void Delete() { throw new NotSupportedException("A workspace is not deleted through its dataset."); }
    }

    // A folder of shapefiles: each one is read into an in-memory SQLite table and written back when it changes.
    public class ShapefileWorkspace : Workspace
    {
        internal const string ShapefileProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1";

        internal ShapefileWorkspace(string folder) : base(folder, ":memory:", ShapefileProgID) { }

        protected override string TableName(string name)
        {
            return name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) ? name.Substring(0, name.Length - 4) : name;
        }

        internal override string FieldName(string name) { return name.Length > 10 ? name.Substring(0, 10) : name; }

        private string FileOf(string name) { return Path.Combine(PathName, name + ".shp"); }

        internal override void Load(string name)
        {
            if (Convert.ToInt64(Scalar("SELECT count(*) FROM sqlite_master WHERE name = @p0 COLLATE NOCASE", name)) > 0) return;
            if (File.Exists(FileOf(name))) Shapefiles.Read(this, name, FileOf(name));
        }

        internal override void Changed(GdbTable table) { Shapefiles.Write(table, FileOf(table.Name)); }

        internal override void Drop(string name)
        {
            base.Drop(name);
            foreach (string ext in new[] { ".shp", ".shx", ".dbf", ".prj", ".cpg" })
                File.Delete(Path.Combine(PathName, name + ext));
        }

        public override IEnumDatasetName DatasetNames(esriDatasetType DatasetType)
        {
            var names = new List<IDatasetName>();
            if (DatasetType == esriDatasetType.esriDTFeatureClass)
                foreach (string file in Directory.GetFiles(PathName, "*.shp").OrderBy(f => f))
                    names.Add(new FeatureClassName { Name = Path.GetFileNameWithoutExtension(file), WorkspaceName = (IWorkspaceName)FullName });
            return new DatasetNameEnum(names);
        }
    }

    internal static class Sql
    {
        public static string Q(string name) { return "\"" + name.Replace("\"", "\"\"") + "\""; }
    }

    internal class DatasetNameEnum : IEnumDatasetName
    {
        private readonly List<IDatasetName> m_names;
        private int m_next;

        public DatasetNameEnum(List<IDatasetName> names) { m_names = names; }
        public IDatasetName Next() { return m_next < m_names.Count ? m_names[m_next++] : null; }
        public void Reset() { m_next = 0; }
    }

    // A table or feature class of a workspace (also the base of a joined table and of a query's result).
    public class GdbTable : ITable, IFeatureClass, IDataset, IGeoDataset, IClassSchemaEdit, ISchemaLock
    {
        internal readonly Workspace Ws;
        internal Fields FieldList = new Fields();
        internal string OidColumn;
        internal int ShapeIndex = -1;
        internal esriGeometryType GeometryType = esriGeometryType.esriGeometryNull;
        private string m_alias;

        public string Name { get; }

        internal GdbTable(Workspace ws, string name, bool read = true)
        {
            Ws = ws;
            Name = name;
            if (read) Refresh();
        }

        // Reads the columns: the integer primary key is the OID field, the shape column comes from GDB_ShapeInfo.
        internal void Refresh()
        {
            string shapeField = null;
            using (var cmd = Ws.Command("SELECT ShapeField, ShapeType, AliasName FROM GDB_ShapeInfo WHERE TableName = @p0", Name))
            using (var reader = cmd.ExecuteReader())
                if (reader.Read())
                {
                    shapeField = reader.GetString(0);
                    GeometryType = (esriGeometryType)reader.GetInt32(1);
                    m_alias = reader.IsDBNull(2) ? null : reader.GetString(2);
                }
            FieldList = new Fields();
            OidColumn = null;
            ShapeIndex = -1;
            using (var cmd = Ws.Command("PRAGMA table_info(" + Sql.Q(Name) + ")"))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    string name = reader.GetString(1), type = reader.IsDBNull(2) ? "" : reader.GetString(2).ToUpperInvariant();
                    // A saved query's computed column (a sum) has no declared type: its values give it, as the host types a query's fields.
                    if (type == "") type = Convert.ToString(Ws.Scalar("SELECT typeof(" + Sql.Q(name) + ") FROM " + Sql.Q(Name) + " WHERE " + Sql.Q(name) + " IS NOT NULL LIMIT 1")).ToUpperInvariant().Replace("REAL", "DOUBLE");
                    var field = FieldOf(name, type);
                    if (Convert.ToInt64(reader.GetValue(5)) == 1 && type == "INTEGER") { field.Type = esriFieldType.esriFieldTypeOID; OidColumn = name; }
                    if (shapeField == null && name.Equals("SHAPE", StringComparison.OrdinalIgnoreCase) && type == "BLOB") { shapeField = name; GeometryType = esriGeometryType.esriGeometryPolygon; }
                    if (name.Equals(shapeField, StringComparison.OrdinalIgnoreCase))
                    {
                        field.Type = esriFieldType.esriFieldTypeGeometry;
                        field.GeometryType = GeometryType;
                        ShapeIndex = FieldList.FieldCount;
                    }
                    FieldList.AddField(field);
                }
        }

        internal static Field FieldOf(string name, string type)
        {
            var field = new Field { Name = name, Type = esriFieldType.esriFieldTypeString, Length = 255 };
            var m = Regex.Match(type, @"\((\d+)");
            if (m.Success) field.Length = int.Parse(m.Groups[1].Value);
            if (Regex.IsMatch(type, "SMALLINT|SHORT|BIT|BOOL|YESNO|TINYINT|BYTE")) { field.Type = esriFieldType.esriFieldTypeSmallInteger; field.Length = 2; }
            else if (Regex.IsMatch(type, "INT|LONG|COUNTER")) { field.Type = esriFieldType.esriFieldTypeInteger; field.Length = 4; }
            else if (Regex.IsMatch(type, "DOUBLE|FLOAT|NUMERIC|DECIMAL|CURRENCY|NUMBER")) { field.Type = esriFieldType.esriFieldTypeDouble; field.Length = 8; }
            else if (Regex.IsMatch(type, "REAL|SINGLE")) { field.Type = esriFieldType.esriFieldTypeSingle; field.Length = 4; }
            else if (Regex.IsMatch(type, "DATE|TIME")) { field.Type = esriFieldType.esriFieldTypeDate; field.Length = 8; }
            else if (Regex.IsMatch(type, "BLOB|BINARY|IMAGE|OLE")) field.Type = esriFieldType.esriFieldTypeBlob;
            return field;
        }

        internal static string SqlType(IField f)
        {
            switch (f.Type)
            {
                case esriFieldType.esriFieldTypeOID: return "INTEGER PRIMARY KEY";
                case esriFieldType.esriFieldTypeSmallInteger: return "SMALLINT";
                case esriFieldType.esriFieldTypeInteger: return "INTEGER";
                case esriFieldType.esriFieldTypeSingle: return "REAL";
                case esriFieldType.esriFieldTypeDouble: return "DOUBLE";
                case esriFieldType.esriFieldTypeDate: return "DATETIME";
                case esriFieldType.esriFieldTypeGeometry:
                case esriFieldType.esriFieldTypeBlob: return "BLOB";
                default: return "VARCHAR(" + (f.Length > 0 ? f.Length : 255) + ")";
            }
        }

        // The SQL the rows are read from, and each field's column in it.
        internal virtual string FromSql { get { return Sql.Q(Name); } }
        internal virtual string ColumnSql(int index) { return Sql.Q(Name) + "." + Sql.Q(FieldList[index].Name); }
        internal virtual string OidSql { get { return Sql.Q(Name) + "." + (OidColumn == null ? "rowid" : Sql.Q(OidColumn)); } }

        public IFields Fields { get { return FieldList; } }
        public int FindField(string Name) { return FieldList.FindField(Name); }
        public UID CLSID { get { return new UID { Value = ShapeIndex < 0 ? "esriGeodatabase.Row" : "esriGeodatabase.Feature" }; } }
        public string OIDFieldName { get { return OidColumn ?? ""; } }
        public string AliasName { get { return m_alias ?? Name; } }
        public esriGeometryType ShapeType { get { return GeometryType; } }
        /// <summary>
        /// This stub always gives null here, whereas ArcObjects returns the dataset's spatial
        /// reference; no geometry read from this table carries one either.
        /// </summary>
        public ISpatialReference SpatialReference { get { return null; } }

        internal List<GdbRow> Rows(IQueryFilter filter)
        {
            // Every field is read whatever the filter's SubFields list, whereas ArcObjects may
            // fill only the fields named there.
            var cols = new List<string> { OidSql };
            for (int i = 0; i < FieldList.FieldCount; i++) cols.Add(ColumnSql(i));
            string sql = "SELECT " + string.Join(", ", cols) + " FROM " + FromSql;
            if (filter != null && !string.IsNullOrWhiteSpace(filter.WhereClause)) sql += " WHERE " + DAO.JetSql.Translate(filter.WhereClause);
            List<GdbRow> rows;
            using (var cmd = Ws.Command(sql)) rows = Read(cmd, 1);
            var spatial = filter as ISpatialFilter;
            if (spatial?.Geometry == null || ShapeIndex < 0) return rows;
            var prepared = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(Nts.ToNts(spatial.Geometry));
            return rows.FindAll(r =>
            {
                var shape = r.Shape;
                if (shape == null || shape.IsEmpty) return false;
                var g = Nts.ToNts(shape);
                // Only Contains and Within are told apart in this stub; every other relation, such
                // as Touches, Overlaps or Crosses, is tested as Intersects, whereas ArcObjects
                // evaluates each relation as named.
                switch (spatial.SpatialRel)
                {
                    // The relation reads from the filter's geometry to the feature's: Within with a point finds the polygons holding it.
                    case esriSpatialRelEnum.esriSpatialRelContains: return prepared.Contains(g);
                    case esriSpatialRelEnum.esriSpatialRelWithin: return prepared.Within(g);
                    default: return prepared.Intersects(g);
                }
            });
        }

        // Reads rows whose first column (when oidColumns is 1) is the row's OID and the rest the fields in order.
        internal List<GdbRow> Read(SqliteCommand cmd, int oidColumns)
        {
            var rows = new List<GdbRow>();
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    var row = new GdbRow(this) { Oid = oidColumns == 1 && !reader.IsDBNull(0) ? Convert.ToInt32(reader.GetValue(0)) : -1 };
                    for (int i = 0; i < FieldList.FieldCount; i++)
                        row.Values[i] = FromDb(reader.IsDBNull(i + oidColumns) ? null : reader.GetValue(i + oidColumns), FieldList[i].Type);
                    rows.Add(row);
                }
            return rows;
        }

        private static object FromDb(object value, esriFieldType type)
        {
            if (value == null) return DBNull.Value;
            switch (type)
            {
                case esriFieldType.esriFieldTypeOID:
                case esriFieldType.esriFieldTypeInteger: return value is string ? value : Convert.ToInt32(value);
                case esriFieldType.esriFieldTypeSmallInteger: return value is string ? value : Convert.ToInt16(value);
                case esriFieldType.esriFieldTypeDouble: return value is string ? value : Convert.ToDouble(value);
                case esriFieldType.esriFieldTypeSingle: return value is string ? value : Convert.ToSingle(value);
                case esriFieldType.esriFieldTypeString: return Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
                default: return value;
            }
        }

        private static object ToDb(object value)
        {
            if (value is IGeometry g) return Nts.ToWkb(g);
            if (value is MemoryBlobStream blob) return blob.Bytes;
            return value is DBNull ? null : value;
        }

        internal int OidFieldIndex { get { return OidColumn == null ? -1 : FieldList.FindField(OidColumn); } }

        internal virtual int InsertValues(object[] values)
        {
            ShapeMeasures(values);
            var cols = new List<string>();
            var args = new List<object>();
            for (int i = 0; i < values.Length; i++)
            {
                if (i == OidFieldIndex || values[i] == null) continue;
                cols.Add(Sql.Q(FieldList[i].Name));
                args.Add(ToDb(values[i]));
            }
            string sql = cols.Count == 0 ? "INSERT INTO " + Sql.Q(Name) + " DEFAULT VALUES"
                : "INSERT INTO " + Sql.Q(Name) + " (" + string.Join(", ", cols) + ") VALUES (" + string.Join(", ", args.Select((a, i) => "@p" + i)) + ")";
            Ws.Exec(sql, args.ToArray());
            return Convert.ToInt32(Ws.Scalar("SELECT last_insert_rowid()"));
        }

        // SHAPE_Length and SHAPE_Area follow the shape, where the feature class has them.
        internal void ShapeMeasures(object[] values)
        {
            int area = Ws.ProgID == Geodatabase.Workspace.AccessProgID ? FindField("SHAPE_Area") : -1;
            if (area < 0 || ShapeIndex < 0 || FindField("SHAPE_Length") < 0) return;
            var g = values[ShapeIndex] is IGeometry shape && !shape.IsEmpty ? Nts.ToNts(shape) : null;
            values[area] = g == null ? 0.0 : g.Area;
            values[FindField("SHAPE_Length")] = g == null ? 0.0 : g.Length;
        }

        internal virtual void UpdateValues(int oid, object[] values)
        {
            ShapeMeasures(values);
            var sets = new List<string>();
            var args = new List<object> { oid };
            for (int i = 0; i < values.Length; i++)
            {
                if (i == OidFieldIndex) continue;
                args.Add(ToDb(values[i]));
                sets.Add(Sql.Q(FieldList[i].Name) + " = @p" + (args.Count - 1));
            }
            if (sets.Count > 0)
                Ws.Exec("UPDATE " + Sql.Q(Name) + " SET " + string.Join(", ", sets) + " WHERE " + (OidColumn == null ? "rowid" : Sql.Q(OidColumn)) + " = @p0", args.ToArray());
        }

        internal virtual void DeleteOid(int oid)
        {
            Ws.Exec("DELETE FROM " + Sql.Q(Name) + " WHERE " + (OidColumn == null ? "rowid" : Sql.Q(OidColumn)) + " = @p0", oid);
        }

        // A row of this table holding the values of a row or buffer of any table, matched by field name.
        internal object[] ValuesOf(IRowBuffer buffer)
        {
            if (buffer is GdbRow r && r.Table == this) return r.Values;
            var values = new object[FieldList.FieldCount];
            for (int i = 0; i < values.Length; i++)
            {
                int j = buffer.Fields.FindField(FieldList[i].Name);
                if (j >= 0) values[i] = buffer[j];
            }
            return values;
        }

        /// <summary>
        /// The Recycling flag is ignored here: each row is its own object, whereas a recycling
        /// cursor in ArcObjects hands back one reused row object.
        /// </summary>
        public ICursor Search(IQueryFilter QueryFilter, bool Recycling) { return new GdbCursor(this, Rows(QueryFilter)); }
        public ICursor Update(IQueryFilter QueryFilter, bool Recycling) { return new GdbCursor(this, Rows(QueryFilter)); }
        /// <summary>
        /// The useBuffering flag is ignored, so each InsertRow writes its row at once, whereas a
        /// buffered ArcObjects insert cursor may hold rows until Flush.
        /// </summary>
        public ICursor Insert(bool useBuffering) { return new GdbCursor(this, null); }
        IFeatureCursor IFeatureClass.Search(IQueryFilter filter, bool Recycling) { return new GdbCursor(this, Rows(filter)); }
        IFeatureCursor IFeatureClass.Update(IQueryFilter filter, bool Recycling) { return new GdbCursor(this, Rows(filter)); }
        IFeatureCursor IFeatureClass.Insert(bool useBuffering) { return new GdbCursor(this, null); }
        public IRow CreateRow() { return new GdbRow(this); }
        public IRowBuffer CreateRowBuffer() { return new GdbRow(this); }
        public IFeature CreateFeature() { return new GdbRow(this); }
        public IFeatureBuffer CreateFeatureBuffer() { return new GdbRow(this); }

        public void DeleteSearchedRows(IQueryFilter QueryFilter)
        {
            foreach (var row in Rows(QueryFilter)) DeleteOid(row.Oid);
            Ws.Changed(this);
        }

        public int RowCount(IQueryFilter QueryFilter) { return Rows(QueryFilter).Count; }
        public int FeatureCount(IQueryFilter QueryFilter) { return Rows(QueryFilter).Count; }

        public void AddField(IField Field)
        {
            Ws.Exec("ALTER TABLE " + Sql.Q(Name) + " ADD COLUMN " + Sql.Q(Ws.FieldName(Field.Name)) + " " + SqlType(Field));
            Refresh();
            Ws.Changed(this);
        }

        public IName FullName
        {
            get
            {
                var name = ShapeIndex < 0 ? new TableName() : new FeatureClassName();
                name.Name = Name;
                name.WorkspaceName = (IWorkspaceName)Ws.FullName;
                return name;
            }
        }

        public IWorkspace Workspace { get { return Ws; } }
        public bool CanDelete() { return true; }
        public void Delete() { Ws.Drop(Name); }

        public void AlterAliasName(string Name)
        {
            Ws.Exec("UPDATE GDB_ShapeInfo SET AliasName = @p1 WHERE TableName = @p0", this.Name, Name);
            m_alias = Name;
        }

        /// <summary>
        /// This stub has an empty body and the model name is not kept, whereas ArcObjects changes
        /// the class's model name.
        /// </summary>
        public void AlterModelName(string Name) { }
        /// <summary>
        /// This stub has an empty body and the extension is not set, whereas ArcObjects changes the
        /// class extension and its properties.
        /// </summary>
        public void AlterClassExtensionCLSID(IUID ClassExtensionCLSID, object classExtensionProperties) { }
    }

    // A relationship class made in memory: the origin table joins the destination (a layer's or table's own) on a key.
    internal class MemoryRelationshipClass : IRelationshipClass
    {
        public string Name;
        public GdbTable Origin, Destination;
        public string OriginPrimaryKey, OriginForeignKey;
    }

    // The destination table with the origin's rows joined on, fields named <table>.<field>.
    public class RelQueryTable : GdbTable, IRelQueryTable
    {
        private readonly GdbTable m_source;
        private readonly GdbTable m_origin;
        private readonly string m_from;
        private readonly string m_originAlias;

        internal RelQueryTable(MemoryRelationshipClass rel, esriJoinType joinType) : base(rel.Destination.Ws, rel.Destination.Name, false)
        {
            m_source = rel.Destination;
            m_origin = rel.Origin;
            RelationshipClass = rel;
            ShapeIndex = m_source.ShapeIndex;
            GeometryType = m_source.GeometryType;
            OidColumn = m_source.OidColumn;
            foreach (var t in new[] { m_source, m_origin })
                for (int i = 0; i < t.FieldList.FieldCount; i++)
                {
                    var f = (Field)((Field)t.FieldList[i]).Clone();
                    if (!(t is RelQueryTable)) f.Name = t.Name + "." + f.Name;
                    FieldList.AddField(f);
                }
            string origin = Sql.Q(m_origin.Name);
            // A table already in the join (joined to itself) is named there by the relationship.
            m_originAlias = m_source.FromSql.Contains(origin) ? Sql.Q(rel.Name) : origin;
            if (m_origin.Ws != Ws) origin = Ws.Attach(m_origin.Ws) + "." + origin;
            if (m_origin.Ws != Ws || m_originAlias != Sql.Q(m_origin.Name)) origin += " AS " + m_originAlias;
            m_from = m_source.FromSql + (joinType == esriJoinType.esriLeftInnerJoin ? " INNER JOIN " : " LEFT JOIN ") + origin +
                     " ON " + m_source.ColumnSql(m_source.FindField(rel.OriginForeignKey)) + " = " + OriginColumnSql(m_origin.FindField(rel.OriginPrimaryKey));
        }

        public ITable SourceTable { get { return m_source; } }
        public IRelationshipClass RelationshipClass { get; }

        internal override string FromSql { get { return m_from; } }
        internal override string OidSql { get { return m_source.OidSql; } }

        internal override string ColumnSql(int index)
        {
            int n = m_source.FieldList.FieldCount;
            return index < n ? m_source.ColumnSql(index) : OriginColumnSql(index - n);
        }

        private string OriginColumnSql(int index) { return m_originAlias == Sql.Q(m_origin.Name) ? m_origin.ColumnSql(index) : m_originAlias + "." + Sql.Q(m_origin.FieldList[index].Name); }

        // Edits of a joined row go to the destination table's own fields.
        internal override void UpdateValues(int oid, object[] values) { m_source.UpdateValues(oid, values.Take(m_source.FieldList.FieldCount).ToArray()); }
        internal override void DeleteOid(int oid) { m_source.DeleteOid(oid); }
        internal override int InsertValues(object[] values) { throw new NotSupportedException("Rows are not inserted into a joined table."); }
    }

    // A row, feature or buffer: its OID (-1 until stored) and its values in field order; a shape is read from WKB when first asked for.
    public class GdbRow : IFeature, IFeatureBuffer, IFeatureDraw
    {
        internal readonly GdbTable Table;
        internal int Oid = -1;
        internal readonly object[] Values;

        internal GdbRow(GdbTable table)
        {
            Table = table;
            Values = new object[table.FieldList.FieldCount];
            for (int i = 0; i < Values.Length; i++) Values[i] = i == table.ShapeIndex ? null : (object)DBNull.Value;
        }

        public IFields Fields { get { return Table.FieldList; } }
        public int OID { get { return Oid; } }

        public object this[int Index]
        {
            get
            {
                if (Index == Table.ShapeIndex) return Shape;
                if (Index == Table.OidFieldIndex && Oid >= 0) return Oid;
                return Values[Index];
            }
            set { Values[Index] = value ?? DBNull.Value; }
        }

        public IGeometry Shape
        {
            get
            {
                if (Table.ShapeIndex < 0) return null;
                if (Values[Table.ShapeIndex] is byte[] wkb) Values[Table.ShapeIndex] = Nts.FromWkb(wkb, null);
                return Values[Table.ShapeIndex] as IGeometry;
            }
            set { Values[Table.ShapeIndex] = value; }
        }

        public IGeometry ShapeCopy { get { return Shape is IClone c ? (IGeometry)c.Clone() : Shape; } }
        public IEnvelope Extent { get { return Shape?.Envelope; } }

        public void Store()
        {
            Save();
            Table.Ws.Changed(Table);
        }

        internal void Save()
        {
            if (Oid < 0) Oid = Table.InsertValues(Values);
            else Table.UpdateValues(Oid, Values);
        }

        public void Delete()
        {
            Table.DeleteOid(Oid);
            Table.Ws.Changed(Table);
        }

        // Draws the feature's shape, or the geometry given, with the symbol (installed on the display already, or this one).
        public void Draw(esriDrawPhase drawPhase, Display.IDisplay Display, Display.ISymbol Symbol, bool symbolInstalled, IGeometry Geometry, esriDrawStyle DrawStyle)
        {
            // This stub ignores drawPhase and DrawStyle, and always draws a polygon even for point
            // or line shapes, whereas ArcObjects draws by the geometry's own type.
            if (!symbolInstalled) Display.SetSymbol(Symbol);
            Display.DrawPolygon(Geometry ?? Shape);
        }
    }

    // Search, update and insert cursors: a search reads its rows at once, so writes in between do not disturb it.
    public class GdbCursor : ICursor, IFeatureCursor
    {
        private readonly GdbTable m_table;
        private readonly List<GdbRow> m_rows;
        private int m_next;
        private GdbRow m_current;
        private bool m_dirty;

        internal GdbCursor(GdbTable table, List<GdbRow> rows)
        {
            m_table = table;
            m_rows = rows;
        }

        public IRow NextRow()
        {
            if (m_rows != null && m_next < m_rows.Count) return m_current = m_rows[m_next++];
            Flush();
            return m_current = null;
        }

        public IFeature NextFeature() { return (IFeature)NextRow(); }

        public object InsertRow(IRowBuffer buffer)
        {
            m_dirty = true;
            return m_table.InsertValues(m_table.ValuesOf(buffer));
        }

        public object InsertFeature(IFeatureBuffer buffer) { return InsertRow(buffer); }

        public void UpdateRow(IRow Row)
        {
            var row = (GdbRow)Row;
            m_table.UpdateValues(row.Oid, m_table.ValuesOf(row));
            m_dirty = true;
        }

        public void UpdateFeature(IFeature Feature) { UpdateRow(Feature); }

        public void DeleteRow()
        {
            m_table.DeleteOid(m_current.Oid);
            m_dirty = true;
        }

        public void Flush()
        {
            if (m_dirty) m_table.Ws.Changed(m_table);
            m_dirty = false;
        }
    }

    // A set of selected OIDs of a table (a feature class, or a layer's joined display table).
    public class SelectionSet : ISelectionSet
    {
        internal readonly GdbTable Table;
        internal readonly List<int> Oids = new List<int>();
        private readonly HashSet<int> m_has = new HashSet<int>();

        internal SelectionSet(GdbTable table, IEnumerable<int> oids)
        {
            Table = table;
            foreach (int oid in oids) Add(oid);
        }

        internal void Add(int oid) { if (m_has.Add(oid)) Oids.Add(oid); }
        internal bool Contains(int oid) { return m_has.Contains(oid); }

        public int Count { get { return Oids.Count; } }

        public void Search(IQueryFilter QueryFilter, bool Recycling, ref ICursor Cursor)
        {
            Cursor = new GdbCursor(Table, Rows(QueryFilter));
        }

        internal List<GdbRow> Rows(IQueryFilter filter) { return Table == null ? new List<GdbRow>() : Table.Rows(filter).FindAll(r => m_has.Contains(r.Oid)); }
    }

    // A query over the workspace's tables; its rows are read-only.
    internal class QueryDef : IQueryDef
    {
        private readonly Workspace m_ws;

        public QueryDef(Workspace ws) { m_ws = ws; }

        public string Tables { get; set; }
        public string SubFields { get; set; } = "*";
        public string WhereClause { get; set; } = "";

        public ICursor Evaluate()
        {
            string sql = "SELECT " + (string.IsNullOrEmpty(SubFields) ? "*" : SubFields) + " FROM " + Tables;
            if (!string.IsNullOrWhiteSpace(WhereClause)) sql += " WHERE " + WhereClause;
            var result = new GdbTable(m_ws, Tables, false);
            using (var cmd = m_ws.Command(DAO.JetSql.Translate(sql)))
            {
                using (var reader = cmd.ExecuteReader())
                    for (int i = 0; i < reader.FieldCount; i++)
                        result.FieldList.AddField(GdbTable.FieldOf(reader.GetName(i).Trim('(', ')'), reader.GetDataTypeName(i).ToUpperInvariant()));
                return new GdbCursor(result, result.Read(cmd, 0));
            }
        }
    }

    // Values gone through once, as the callers read them: as an enumerator or with Next.
    internal class ValueEnum : IEnumerator, IEnumVariantSimple
    {
        private readonly List<object> m_values;
        private int m_index = -1;

        public ValueEnum(List<object> values) { m_values = values; }

        public object Current { get { return m_values[m_index]; } }
        public bool MoveNext() { return ++m_index < m_values.Count; }
        public object Next() { return MoveNext() ? Current : null; }
        public void Reset() { m_index = -1; }
    }
}
