// Stand-in for DAO/Jet over SQLite: the engine, its workspaces and the databases they open.
// A database file is an SQLite file. A file that holds plain SQL text instead (the schema scripts
// the parts ship in place of Jet's .mdb templates) is turned into an SQLite file at the same path
// the first time it is opened.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Data.Sqlite;

namespace DAO
{
    /// <summary>The DAO engine: makes workspaces, which open the database files.</summary>
    public class DBEngine : _DBEngine
    {
        private readonly WorkspacesImpl m_workspaces = new WorkspacesImpl();

        public Workspaces Workspaces { get { return m_workspaces; } }

        /// <summary>
        /// UserName, Password and UseType are ignored, so any credentials give a workspace, where
        /// DAO checks them against the workgroup's accounts and fails on a wrong password.
        /// </summary>
        public Workspace CreateWorkspace(string Name, string UserName, string Password, object UseType = null)
        {
            return new WorkspaceImpl(Name);
        }
    }

    /// <summary>The private engine (its own settings in the real one); here it works as DBEngine.</summary>
    public class PrivDBEngine : DBEngine
    {
    }

    public class WorkspacesImpl : Workspaces
    {
        private readonly List<WorkspaceImpl> m_items = new List<WorkspaceImpl>();

        public void Append(object Object) { m_items.Add((WorkspaceImpl)Object); }
    }

    public class WorkspaceImpl : Workspace
    {
        public WorkspaceImpl(string name) { Name = name; }

        public string Name { get; }

        /// <summary>
        /// Options, ReadOnly and Connect are ignored. The file always opens shared and writable,
        /// where DAO opens it exclusively when Options is True and read-only when ReadOnly is True.
        /// </summary>
        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            return new DatabaseImpl(Name);
        }
    }

    public class DatabaseImpl : Database
    {
        internal const string PropertiesTable = "MSysDAOProperties";
        private readonly string m_name;
        internal SqliteConnection Connection;

        internal DatabaseImpl(string path)
        {
            string file = Jet.LocalPath(path);
            if (!File.Exists(file)) throw Jet.Error(3024, "Could not find file '" + path + "'.");
            string script = null;
            var head = new byte[16];
            using (var fs = File.OpenRead(file)) fs.Read(head, 0, 16);
            // A file of length 0 skips the script branch, so SQLite opens it as a new, empty
            // database, where Jet refuses such a file as an unrecognized database format.
            if (new FileInfo(file).Length > 0 && Encoding.ASCII.GetString(head) != "SQLite format 3\0")
            {
                script = File.ReadAllText(file);
                File.Delete(file);
            }
            m_name = path;
            Connection = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, Pooling = false }.ToString());
            Connection.Open();
            if (script != null)
            {
                try
                {
                    using (var tr = Connection.BeginTransaction())
                    using (var cmd = Connection.CreateCommand())
                    {
                        cmd.Transaction = tr;
                        cmd.CommandText = script;
                        cmd.ExecuteNonQuery();
                        tr.Commit();
                    }
                }
                catch (SqliteException ex)
                {
                    // The script stays as it was, and the open fails as Jet's does on a file it can't read.
                    Connection.Dispose();
                    File.WriteAllText(file, script);
                    throw Jet.Error(3343, "Unrecognized database format '" + path + "'. " + ex.Message);
                }
            }
        }

        public string Name
        {
            get
            {
                if (Connection == null) throw Jet.Error(3420, "Object invalid or no longer set.");
                return m_name;
            }
        }

        internal SqliteConnection Open
        {
            get { return Connection ?? throw Jet.Error(3420, "Object invalid or no longer set."); }
        }

        public TableDefs TableDefs { get { return new TableDefsImpl(this); } }

        public Properties Properties { get { return new PropertiesImpl(this); } }

        public Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null)
        {
            var type = Type == null || Type == System.Type.Missing ? (RecordsetTypeEnum)0 : (RecordsetTypeEnum)Convert.ToInt32(Type);
            return new RecordsetImpl(this, Name, type, null);
        }

        public Recordset OpenTable(string Name, object Options = null)
        {
            return new RecordsetImpl(this, Name, RecordsetTypeEnum.dbOpenTable, null);
        }

        /// <summary>
        /// Attributes, SourceTableName and Connect are ignored, so no linked table can be made. DAO
        /// uses the last two to attach a table from another database.
        /// </summary>
        public TableDef CreateTableDef(object Name = null, object Attributes = null, object SourceTableName = null, object Connect = null)
        {
            return new TableDefImpl(this, Jet.Text(Name), false);
        }

        /// <summary>
        /// Name is ignored and nothing is stored in the database. DAO saves a QueryDef created with
        /// a name in the database's QueryDefs at once.
        /// </summary>
        public QueryDef CreateQueryDef(object Name = null, object SQLText = null)
        {
            return new QueryDefImpl(this, Jet.Text(SQLText));
        }

        /// <summary>
        /// Type and DDL are ignored, and the value keeps whatever .NET type it came with, where DAO
        /// stores the property with the DataTypeEnum type it is given.
        /// </summary>
        public Property CreateProperty(object Name = null, object Type = null, object Value = null, object DDL = null)
        {
            return new PropertyImpl(null, Jet.Text(Name), Value);
        }

        public void Close()
        {
            if (Connection == null) throw Jet.Error(3420, "Object invalid or no longer set.");
            Connection.Dispose();
            Connection = null;
        }

        internal SqliteCommand Command(string sql, IList<object> values = null)
        {
            var cmd = Open.CreateCommand();
            cmd.CommandText = sql;
            if (values != null)
            {
                for (int i = 0; i < values.Count; i++) cmd.Parameters.AddWithValue("@p" + i, Jet.ToSqlite(values[i]));
            }
            return cmd;
        }

        /// <summary>The type of a table or view by name, or null when the database has none.</summary>
        internal string ObjectType(string name)
        {
            using (var cmd = Command("SELECT type FROM sqlite_master WHERE type IN ('table', 'view') AND name = @p0 COLLATE NOCASE", new object[] { name }))
            {
                return cmd.ExecuteScalar() as string;
            }
        }

        internal List<string> TableNames()
        {
            var names = new List<string>();
            using (var cmd = Command("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' AND name <> @p0 ORDER BY name", new object[] { PropertiesTable }))
            using (var r = cmd.ExecuteReader())
            {
                while (r.Read()) names.Add(r.GetString(0));
            }
            return names;
        }

        /// <summary>Name and declared type of each column of a table, in order.</summary>
        internal List<KeyValuePair<string, string>> Columns(string table)
        {
            var cols = new List<KeyValuePair<string, string>>();
            using (var cmd = Command("SELECT name, type FROM pragma_table_info(@p0)", new object[] { table }))
            using (var r = cmd.ExecuteReader())
            {
                while (r.Read()) cols.Add(new KeyValuePair<string, string>(r.GetString(0), r.IsDBNull(1) ? "" : r.GetString(1)));
            }
            return cols;
        }
    }

    public class QueryDefImpl : QueryDef
    {
        private readonly DatabaseImpl m_db;
        private readonly string m_sql;
        private readonly ParametersImpl m_parameters = new ParametersImpl();

        internal QueryDefImpl(DatabaseImpl db, string sql)
        {
            m_db = db;
            m_sql = sql;
            // "PARAMETERS name type, ...;" declares the names the statement uses as parameters.
            var m = System.Text.RegularExpressions.Regex.Match(sql, @"^\s*PARAMETERS\s+([^;]*);", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            if (m.Success)
            {
                m_sql = sql.Substring(m.Length);
                foreach (string decl in m.Groups[1].Value.Split(','))
                {
                    string[] parts = decl.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    if (parts.Length > 0) m_parameters.Items.Add(new ParameterImpl(parts[0].Trim('[', ']')));
                }
            }
        }

        public Parameters Parameters { get { return m_parameters; } }

        public Recordset OpenRecordset(object Type = null, object Options = null, object LockEdit = null)
        {
            var type = Type == null || Type == System.Type.Missing ? (RecordsetTypeEnum)0 : (RecordsetTypeEnum)Convert.ToInt32(Type);
            var values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (ParameterImpl p in m_parameters.Items) values[p.Name] = p.Value;
            return new RecordsetImpl(m_db, m_sql, type, values);
        }
    }

    public class ParametersImpl : Parameters
    {
        internal readonly List<ParameterImpl> Items = new List<ParameterImpl>();

        public Parameter this[object Item]
        {
            get
            {
                if (Item is string s) return Items.Find(p => string.Equals(p.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw Jet.Error(3265, "Item not found in this collection.");
                // An index out of range throws .NET's ArgumentOutOfRangeException here, where DAO
                // raises its error 3265, as the name lookup above does.
                return Items[Convert.ToInt32(Item)];
            }
        }
    }

    public class ParameterImpl : Parameter
    {
        internal ParameterImpl(string name) { Name = name; }
        internal string Name { get; }
        public object Value { get; set; } = DBNull.Value;
    }

    /// <summary>The database's own named properties, kept in a table of their own.</summary>
    public class PropertiesImpl : Properties
    {
        private readonly DatabaseImpl m_db;

        internal PropertiesImpl(DatabaseImpl db) { m_db = db; }

        public Property this[object Item]
        {
            get
            {
                string name = Jet.Text(Item);
                // Only properties added through Append are found. DAO's built-in database
                // properties, such as Version or Connect, give error 3270 here instead of their
                // values.
                if (m_db.ObjectType(DatabaseImpl.PropertiesTable) != null)
                {
                    using (var cmd = m_db.Command("SELECT Value FROM " + DatabaseImpl.PropertiesTable + " WHERE Name = @p0 COLLATE NOCASE", new object[] { name }))
                    using (var r = cmd.ExecuteReader())
                    {
                        if (r.Read()) return new PropertyImpl(m_db, name, r.GetValue(0));
                    }
                }
                throw Jet.Error(3270, "Property not found.");
            }
        }

        public void Append(object Object)
        {
            var prop = (PropertyImpl)Object;
            using (var cmd = m_db.Command("CREATE TABLE IF NOT EXISTS " + DatabaseImpl.PropertiesTable + " (Name TEXT PRIMARY KEY COLLATE NOCASE, Value)"))
            {
                cmd.ExecuteNonQuery();
            }
            using (var cmd = m_db.Command("INSERT INTO " + DatabaseImpl.PropertiesTable + " (Name, Value) VALUES (@p0, @p1)", new object[] { prop.Name, prop.Value }))
            {
                try { cmd.ExecuteNonQuery(); }
                catch (SqliteException) { throw Jet.Error(3367, "Cannot append. An object with that name already exists in the collection."); }
            }
            prop.Database = m_db;
        }
    }

    public class PropertyImpl : Property
    {
        private object m_value;

        internal PropertyImpl(DatabaseImpl db, string name, object value)
        {
            Database = db;
            Name = name;
            m_value = value;
        }

        internal DatabaseImpl Database;

        public string Name { get; set; }

        public object Value
        {
            get { return m_value; }
            set
            {
                m_value = value;
                if (Database == null) return;
                using (var cmd = Database.Command("UPDATE " + DatabaseImpl.PropertiesTable + " SET Value = @p1 WHERE Name = @p0 COLLATE NOCASE", new object[] { Name, value }))
                {
                    cmd.ExecuteNonQuery();
                }
            }
        }
    }

    /// <summary>What Jet does and SQLite doesn't: its types, its errors and the bits of its SQL dialect the files use.</summary>
    internal static class Jet
    {
        internal static COMException Error(int number, string message)
        {
            // DAO errors reach .NET callers as COMExceptions; the Jet error number is in the message.
            return new COMException(message + " (" + number + ")", unchecked((int)0x800A0000) | number);
        }

        internal static string Text(object value)
        {
            return value == null || value == Type.Missing || value is DBNull ? "" : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>The add-ins build Windows paths; the file is looked up with this system's separators.</summary>
        internal static string LocalPath(string path)
        {
            if (Path.DirectorySeparatorChar == '\\' || string.IsNullOrEmpty(path)) return path;
            path = path.Replace('\\', '/');
            if (File.Exists(path)) return path;
            string dir = Path.GetDirectoryName(path);
            if (!string.IsNullOrEmpty(dir) && Directory.Exists(dir))
            {
                foreach (string f in Directory.GetFiles(dir))
                {
                    if (string.Equals(Path.GetFileName(f), Path.GetFileName(path), StringComparison.OrdinalIgnoreCase)) return f;
                }
            }
            return path;
        }

        internal static string Quote(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        /// <summary>The DAO type of a column from its declared type (Jet's DDL names and SQLite's).</summary>
        internal static DataTypeEnum TypeOf(string declared)
        {
            string t = (declared ?? "").ToUpperInvariant();
            int paren = t.IndexOf('(');
            if (paren >= 0) t = t.Substring(0, paren);
            t = t.Trim();
            switch (t)
            {
                case "": return 0;
                case "BIT": case "YESNO": case "LOGICAL": case "BOOLEAN": return DataTypeEnum.dbBoolean;
                case "BYTE": case "TINYINT": return DataTypeEnum.dbByte;
                case "SHORT": case "SMALLINT": return DataTypeEnum.dbInteger;
                case "CURRENCY": case "MONEY": return DataTypeEnum.dbCurrency;
                case "SINGLE": return DataTypeEnum.dbSingle;
                case "DOUBLE": case "FLOAT": case "REAL": case "NUMBER": case "NUMERIC": return DataTypeEnum.dbDouble;
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP": return DataTypeEnum.dbDate;
                case "MEMO": case "LONGTEXT": case "NOTE": return DataTypeEnum.dbMemo;
                case "BLOB": case "BINARY": case "LONGBINARY": case "OLEOBJECT": case "IMAGE": return DataTypeEnum.dbLongBinary;
            }
            if (t.Contains("INT") || t == "LONG" || t == "COUNTER" || t == "AUTOINCREMENT") return DataTypeEnum.dbLong;
            return DataTypeEnum.dbText;
        }

        /// <summary>The column type for CREATE TABLE and ALTER TABLE, named so that TypeOf gives the DAO type back.</summary>
        internal static string Declare(DataTypeEnum type, int size)
        {
            switch (type)
            {
                case DataTypeEnum.dbBoolean: return "BIT";
                case DataTypeEnum.dbByte: return "BYTE";
                case DataTypeEnum.dbInteger: return "SHORT";
                case DataTypeEnum.dbLong: return "INTEGER";
                case DataTypeEnum.dbCurrency: return "CURRENCY";
                case DataTypeEnum.dbSingle: return "SINGLE";
                case DataTypeEnum.dbDouble: return "DOUBLE";
                case DataTypeEnum.dbDate: return "DATETIME";
                case DataTypeEnum.dbMemo: return "LONGTEXT COLLATE NOCASE";
                case DataTypeEnum.dbBinary: case DataTypeEnum.dbLongBinary: return "BLOB";
                // SQLite does not enforce the length in TEXT(n), so a text longer than the field's
                // size is stored in full, where Jet rejects it as too long for the field.
                default: return "TEXT(" + (size > 0 ? size : 255) + ") COLLATE NOCASE";
            }
        }

        /// <summary>A value read from SQLite, as DAO gives it for a field of that type.</summary>
        internal static object FromSqlite(object v, DataTypeEnum type)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            var inv = System.Globalization.CultureInfo.InvariantCulture;
            switch (type)
            {
                case DataTypeEnum.dbBoolean:
                    if (v is string s) return s.Equals("true", StringComparison.OrdinalIgnoreCase) || (double.TryParse(s, System.Globalization.NumberStyles.Any, inv, out double d) && d != 0);
                    return Convert.ToDouble(v, inv) != 0;
                case DataTypeEnum.dbByte: return Convert.ToByte(v, inv);
                case DataTypeEnum.dbInteger: return Convert.ToInt16(v, inv);
                case DataTypeEnum.dbLong: return Convert.ToInt32(v, inv);
                case DataTypeEnum.dbCurrency: return Convert.ToDecimal(v, inv);
                case DataTypeEnum.dbSingle: return Convert.ToSingle(v, inv);
                case DataTypeEnum.dbDouble: return Convert.ToDouble(v, inv);
                case DataTypeEnum.dbDate:
                    if (v is string ds) return DateTime.Parse(ds, inv);
                    return DateTime.FromOADate(Convert.ToDouble(v, inv));
                case DataTypeEnum.dbText: case DataTypeEnum.dbMemo: return v is byte[] ? Encoding.UTF8.GetString((byte[])v) : Convert.ToString(v, inv);
                case DataTypeEnum.dbBinary: case DataTypeEnum.dbLongBinary: return v is string bs ? Encoding.UTF8.GetBytes(bs) : v;
            }
            // An expression column has no declared type: Jet gives whole numbers as Long.
            if (v is long l && l >= int.MinValue && l <= int.MaxValue) return (int)l;
            return v;
        }

        /// <summary>A value from the add-ins, as SQLite stores it (Jet's True is -1).</summary>
        internal static object ToSqlite(object v)
        {
            if (v == null || v == Type.Missing) return DBNull.Value;
            if (v is bool b) return b ? -1 : 0;
            if (v is Enum) return Convert.ToInt64(v);
            if (v is DateTime dt) return dt.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
            if (v is char c) return c.ToString();
            return v;
        }

        /// <summary>
        /// Jet SQL as the files give it, in SQLite's dialect: True and False become -1 and 0, "strings"
        /// become 'strings', and the names of a query's parameters become bound parameters.
        /// </summary>
        internal static string Translate(string sql, IDictionary<string, object> parameters, List<object> values)
        {
            // Only quoted text, bracketed names, True, False and parameter names are rewritten.
            // Other Jet syntax passes through unchanged and means something else, or nothing, to
            // SQLite: #date# literals, * and ? as LIKE wildcards, and & joining strings (a bitwise
            // AND in SQLite).
            var sb = new StringBuilder();
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                if (c == '\'' || c == '"' || c == '[')
                {
                    char close = c == '[' ? ']' : c;
                    int j = i + 1;
                    var lit = new StringBuilder();
                    while (j < sql.Length)
                    {
                        if (sql[j] == close)
                        {
                            if (close != ']' && j + 1 < sql.Length && sql[j + 1] == close) { lit.Append(close); j += 2; continue; }
                            break;
                        }
                        lit.Append(sql[j]);
                        j++;
                    }
                    if (c == '[') sb.Append(Quote(lit.ToString()));
                    else sb.Append('\'').Append(lit.ToString().Replace("'", "''")).Append('\'');
                    i = j + 1;
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    int j = i;
                    while (j < sql.Length && (char.IsLetterOrDigit(sql[j]) || sql[j] == '_')) j++;
                    string word = sql.Substring(i, j - i);
                    bool member = i > 0 && sql[i - 1] == '.';
                    if (!member && word.Equals("True", StringComparison.OrdinalIgnoreCase)) sb.Append("-1");
                    else if (!member && word.Equals("False", StringComparison.OrdinalIgnoreCase)) sb.Append("0");
                    else if (!member && parameters != null && parameters.TryGetValue(word, out object value))
                    {
                        sb.Append("@p").Append(values.Count);
                        values.Add(value);
                    }
                    else sb.Append(word);
                    i = j;
                }
                else
                {
                    sb.Append(c);
                    i++;
                }
            }
            return sb.ToString();
        }
    }
}
