// Stands in for the Jet engine's SQL dialect and files: opens the SQLite file at a .mdb path and turns Jet SQL into SQLite SQL (shared by DAO and the OleDb stand-in).
using System;
using System.Globalization;
using System.IO;
using System.Text;
using Mono.Data.Sqlite;

namespace DAO
{
    public static class JetSql
    {
        static JetSql() { SqliteFunction.RegisterFunction(typeof(NzFunction)); }

        // Opens the existing SQLite file at path (backslashes become slashes off Windows).
        public static SqliteConnection Open(string path)
        {
            if (Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            var cn = new SqliteConnection("Data Source=" + path + ";FailIfMissing=True");
            cn.Open();
            return cn;
        }

        // Jet -> SQLite (and the server's MINUS): & joins, "text" literals, #m/d/yyyy# dates, True/False, / as real division, no trailing ';'. Nz is a registered function; IIf and [a].[b] SQLite knows.
        public static string Translate(string sql)
        {
            sql = (sql ?? "").Trim().TrimEnd(';', ' ', '\r', '\n', '\t');
            // The server dialect the plan-geography SQL is written in: "update T p set" aliases the table without AS.
            sql = System.Text.RegularExpressions.Regex.Replace(sql, @"^update\s+(\w+)\s+(?!set\b)(\w+)\s+set\b", "update $1 AS $2 set", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            var sb = new StringBuilder(sql.Length + 16);
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'' || c == '[')
                {
                    char close = c == '[' ? ']' : '\'';
                    int j = sql.IndexOf(close, i + 1);
                    while (c == '\'' && j >= 0 && j + 1 < sql.Length && sql[j + 1] == '\'') j = sql.IndexOf('\'', j + 2);
                    if (j < 0) j = sql.Length - 1;
                    sb.Append(sql, i, j - i + 1);
                    i = j;
                }
                else if (c == '"')
                {
                    var lit = new StringBuilder();
                    int j = i + 1;
                    for (; j < sql.Length; j++)
                    {
                        if (sql[j] == '"') { if (j + 1 < sql.Length && sql[j + 1] == '"') { lit.Append('"'); j++; continue; } break; }
                        lit.Append(sql[j]);
                    }
                    sb.Append('\'').Append(lit.ToString().Replace("'", "''")).Append('\'');
                    i = j;
                }
                else if (c == '#' && TryDate(sql, i, out int end, out string iso)) { sb.Append('\'').Append(iso).Append('\''); i = end; }
                else if (c == '/' && i + 1 < sql.Length && sql[i + 1] == '*')
                {
                    int j = sql.IndexOf("*/", i + 2);
                    j = j < 0 ? sql.Length - 1 : j + 1;
                    sb.Append(sql, i, j - i + 1);
                    i = j;
                }
                else if (c == '&') sb.Append("||");
                else if (c == '/') sb.Append("*1.0/");
                else if (char.IsLetter(c) || c == '_')
                {
                    int j = i;
                    while (j < sql.Length && (char.IsLetterOrDigit(sql[j]) || sql[j] == '_')) j++;
                    string w = sql.Substring(i, j - i);
                    bool qualified = (i > 0 && sql[i - 1] == '.') || (j < sql.Length && sql[j] == '.');
                    if (!qualified && w.Equals("True", StringComparison.OrdinalIgnoreCase)) sb.Append('1');
                    else if (!qualified && w.Equals("False", StringComparison.OrdinalIgnoreCase)) sb.Append('0');
                    else if (!qualified && w.Equals("minus", StringComparison.OrdinalIgnoreCase)) sb.Append("EXCEPT");
                    else sb.Append(w);
                    i = j - 1;
                }
                else sb.Append(c);
            }
            return sb.ToString();
        }

        static bool TryDate(string s, int i, out int end, out string iso)
        {
            iso = null;
            end = s.IndexOf('#', i + 1);
            if (end < 0 || end - i > 30) return false;
            DateTime d;
            if (!DateTime.TryParse(s.Substring(i + 1, end - i - 1), CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return false;
            iso = d.TimeOfDay == TimeSpan.Zero ? d.ToString("yyyy-MM-dd") : d.ToString("yyyy-MM-dd HH:mm:ss");
            return true;
        }
    }

    // Jet's Nz(value[, valueIfNull]); with one argument a null gives 0.
    [SqliteFunction(Name = "Nz", Arguments = -1, FuncType = FunctionType.Scalar)]
    public class NzFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            object v = args.Length > 0 ? args[0] : null;
            if (v != null && !(v is DBNull)) return v;
            return args.Length > 1 ? args[1] : 0;
        }
    }
}
