// Stands in for DAO (DBEngine, Database, QueryDef, Recordset, Field) on the SQLite file at the .mdb path; a saved query is a SQLite view.
using System;
using System.Collections.Generic;
using Mono.Data.Sqlite;

namespace DAO
{
    public enum RecordsetTypeEnum { dbOpenSnapshot = 4 }
    public enum RecordsetOptionEnum { dbFailOnError = 128 }
    public enum DataTypeEnum { dbLong = 4, dbDouble = 7, dbText = 10, dbLongBinary = 11, dbMemo = 12 }

    public class DBEngine
    {
        public Database OpenDatabase(string name) { return new Database(JetSql.Open(name)); }

        // SQLite keeps no password: the connect string (";PWD=...") is not checked.
        public Database OpenDatabase(string name, object options, object readOnly, object connect) { return OpenDatabase(name); }
    }

    public class DBEngineClass : DBEngine { }

    public class Database
    {
        internal SqliteConnection Cn;
        internal Database(SqliteConnection cn) { Cn = cn; }

        public QueryDefs QueryDefs { get { return new QueryDefs(this); } }

        // Each statement runs whole or not at all, as with dbFailOnError.
        public void Execute(string query, object options = null)
        {
            // The transaction is used with or without dbFailOnError, whereas DAO without that
            // option keeps the changes that succeeded.
            using (var tx = Cn.BeginTransaction())
            using (var cmd = new SqliteCommand(JetSql.Translate(query), Cn, tx))
            {
                cmd.ExecuteNonQuery();
                tx.Commit();
            }
        }

        // An empty name gives a temporary query; a named one is saved as a view (an existing name is an error).
        public QueryDef CreateQueryDef(string name = "", string sqlText = null)
        {
            if (!string.IsNullOrEmpty(name) && ViewExists(name)) throw new InvalidOperationException("Object '" + name + "' already exists.");
            var q = new QueryDef(this, name);
            if (sqlText != null) q.SQL = sqlText;
            return q;
        }

        // name is a table, a saved query or an SQL statement.
        public Recordset OpenRecordset(string name, object type = null)
        {
            // The type argument is ignored, so every recordset here is a snapshot, whereas DAO
            // opens a local table as a table-type recordset by default.
            bool isObject = (long)Scalar("SELECT count(*) FROM sqlite_master WHERE type IN ('table','view') AND name = @n COLLATE NOCASE", name) > 0;
            return new Recordset(Cn, isObject ? "SELECT * FROM [" + name + "]" : JetSql.Translate(name));
        }

        public void Close() { Cn.Close(); }

        internal bool ViewExists(string name)
        {
            return (long)Scalar("SELECT count(*) FROM sqlite_master WHERE type = 'view' AND name = @n COLLATE NOCASE", name) > 0;
        }

        internal object Scalar(string sql, string name)
        {
            using (var cmd = new SqliteCommand(sql, Cn))
            {
                cmd.Parameters.AddWithValue("@n", name);
                return cmd.ExecuteScalar();
            }
        }
    }

    public class QueryDefs
    {
        readonly Database m_db;
        internal QueryDefs(Database db) { m_db = db; }

        public QueryDef this[string name]
        {
            get
            {
                // DAO reports a missing item as a COM error, not as IndexOutOfRangeException.
                if (!m_db.ViewExists(name)) throw new IndexOutOfRangeException("Item not found in this collection.");
                return new QueryDef(m_db, name);
            }
        }
    }

    public class QueryDef
    {
        readonly Database m_db;
        string m_sql;
        internal QueryDef(Database db, string name) { m_db = db; Name = name; }

        internal string Name { get; private set; }
        /// <summary>
        /// Always true in this stub, while DAO reports whether the query's results can be updated.
        /// </summary>
        public bool Updatable { get { return true; } }

        // Setting the SQL of a saved query replaces its view.
        public string SQL
        {
            set
            {
                m_sql = value;
                if (string.IsNullOrEmpty(Name)) return;
                using (var tx = m_db.Cn.BeginTransaction())
                {
                    using (var cmd = new SqliteCommand("DROP VIEW IF EXISTS [" + Name + "]", m_db.Cn, tx)) cmd.ExecuteNonQuery();
                    using (var cmd = new SqliteCommand("CREATE VIEW [" + Name + "] AS " + JetSql.Translate(value), m_db.Cn, tx)) cmd.ExecuteNonQuery();
                    tx.Commit();
                }
            }
        }

        public Recordset OpenRecordset(object type = null)
        {
            return string.IsNullOrEmpty(Name) ? new Recordset(m_db.Cn, JetSql.Translate(m_sql)) : m_db.OpenRecordset(Name, type);
        }
    }

    // A snapshot: all rows are read when it opens.
    public class Recordset
    {
        internal readonly List<object[]> Rows = new List<object[]>();
        internal readonly List<Type> Types = new List<Type>();
        internal int Pos;
        readonly Fields m_fields;

        internal Recordset(SqliteConnection cn, string sql)
        {
            var names = new List<string>();
            using (var cmd = new SqliteCommand(sql, cn))
            using (var r = cmd.ExecuteReader())
            {
                for (int i = 0; i < r.FieldCount; i++) { names.Add(r.GetName(i)); Types.Add(r.GetFieldType(i)); }
                while (r.Read())
                {
                    var row = new object[r.FieldCount];
                    r.GetValues(row);
                    Rows.Add(row);
                }
            }
            m_fields = new Fields(this, names);
        }

        public Fields Fields { get { return m_fields; } }
        /// <summary>
        /// Counts every row at once, whereas a DAO snapshot counts only the rows reached until it
        /// moves to the last.
        /// </summary>
        public int RecordCount { get { return Rows.Count; } }
        internal bool EOF { get { return Pos >= Rows.Count; } }
        public void MoveFirst() { Pos = 0; }
        /// <summary>
        /// Moving past the end does nothing here, while DAO raises an error.
        /// </summary>
        public void MoveNext() { if (Pos < Rows.Count) Pos++; }
        public void Close() { }
    }

    public class Fields
    {
        readonly Recordset m_rs;
        readonly List<string> m_names;
        internal Fields(Recordset rs, List<string> names) { m_rs = rs; m_names = names; }

        public int Count { get { return m_names.Count; } }

        public Field this[object index]
        {
            get
            {
                int i = index is string ? m_names.FindIndex(n => string.Equals(n, (string)index, StringComparison.OrdinalIgnoreCase)) : Convert.ToInt32(index);
                if (i < 0 || i >= m_names.Count) throw new IndexOutOfRangeException("Item not found in this collection.");
                return new Field(m_rs, i, m_names[i]);
            }
        }
    }

    public class Field
    {
        readonly Recordset m_rs;
        readonly int m_index;
        internal Field(Recordset rs, int index, string name) { m_rs = rs; m_index = index; Name = name; }

        public string Name { get; private set; }

        // SQLite has no memo type: long text is dbText.
        public DataTypeEnum Type
        {
            get
            {
                Type t = m_rs.Types[m_index];
                if (t == typeof(string)) return DataTypeEnum.dbText;
                if (t == typeof(byte[])) return DataTypeEnum.dbLongBinary;
                // Every other column type reports dbDouble here, dates included.
                return t == typeof(long) || t == typeof(int) ? DataTypeEnum.dbLong : DataTypeEnum.dbDouble;
            }
        }

        public object Value
        {
            get
            {
                if (m_rs.EOF) throw new InvalidOperationException("No current record.");
                return m_rs.Rows[m_rs.Pos][m_index];
            }
        }
    }
}
