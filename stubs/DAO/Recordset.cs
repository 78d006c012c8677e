// Stand-in for DAO/Jet over SQLite: recordsets and their fields.
// A recordset reads its rows when it opens and moves through them in memory; AddNew/Edit and
// Update, and Delete, write to SQLite at once. A recordset over one table (a table name, or a SELECT from one
// table) keeps each row's rowid, so it can write; any other SQL gives a read-only recordset.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace DAO
{
    public class RecordsetImpl : Recordset
    {
        private const string Key = "__daokey";
        private static readonly Regex SingleTable = new Regex(
            @"^\s*SELECT\s+(?!DISTINCT\b)(?<cols>.+?)\s+FROM\s+(?<table>\[[^\]]+\]|\w+)\s*(?<rest>(WHERE|ORDER)\b.*)?$",
            RegexOptions.IgnoreCase | RegexOptions.Singleline);

        private DatabaseImpl m_db;
        private readonly string m_table;      // the table the rows are written to, or null
        private readonly string m_source;     // the SELECT that gives the key and the fields
        private readonly List<object> m_values = new List<object>();
        private readonly IDictionary<string, object> m_parameters;
        internal readonly List<string> Names = new List<string>();
        internal readonly List<DataTypeEnum> Types = new List<DataTypeEnum>();
        private readonly List<object[]> m_rows = new List<object[]>();
        private readonly List<long> m_keys = new List<long>();
        private int m_pos;
        private object[] m_buffer;            // the row being edited or added
        private bool[] m_dirty;
        private bool m_adding;
        private readonly FieldsImpl m_fields;

        /// <summary>
        /// The type argument matters only for a name that is neither a table nor a view, where
        /// dbOpenTable raises 3011. A table opened as dbOpenSnapshot is still writable here, while
        /// a DAO snapshot is read-only.
        /// </summary>
        internal RecordsetImpl(DatabaseImpl db, string name, RecordsetTypeEnum type, IDictionary<string, object> parameters)
        {
            m_db = db;
            m_parameters = parameters;
            string trimmed = name.Trim();
            string kind = Regex.IsMatch(trimmed, @"^(\[[^\]]+\]|[\w ]+)$") ? db.ObjectType(trimmed.Trim('[', ']')) : null;
            if (kind == "table")
            {
                m_table = trimmed.Trim('[', ']');
                m_source = "SELECT _rowid_ AS " + Key + ", * FROM " + Jet.Quote(m_table);
            }
            else if (kind == "view")
            {
                // A view gives a read-only recordset here, while DAO can update a recordset over a
                // stored query of one table.
                m_source = "SELECT ROW_NUMBER() OVER () AS " + Key + ", * FROM " + Jet.Quote(trimmed.Trim('[', ']'));
            }
            else if (type == RecordsetTypeEnum.dbOpenTable)
            {
                throw Jet.Error(3011, "The Microsoft Jet database engine could not find the object '" + name + "'.");
            }
            else
            {
                string sql = Jet.Translate(trimmed.TrimEnd(';'), parameters, m_values);
                var m = SingleTable.Match(sql);
                if (m.Success && !Regex.IsMatch(m.Groups["rest"].Value, @"\b(JOIN|GROUP|UNION)\b", RegexOptions.IgnoreCase))
                {
                    m_table = m.Groups["table"].Value.Trim('[', ']');
                    m_source = "SELECT " + Jet.Quote(m_table) + "._rowid_ AS " + Key + ", " + sql.Substring(m.Groups["cols"].Index);
                }
                else
                {
                    m_source = "SELECT ROW_NUMBER() OVER () AS " + Key + ", * FROM (" + sql + ")";
                }
            }
            // The rows are read once, here. Unlike a DAO dynaset, later changes to these rows made
            // through other recordsets or through SQL don't show until the recordset is opened
            // again.
            using (var cmd = m_db.Command(m_source, m_values))
            using (var r = cmd.ExecuteReader())
            {
                for (int i = 1; i < r.FieldCount; i++)
                {
                    Names.Add(r.GetName(i));
                    Types.Add(Jet.TypeOf(r.GetDataTypeName(i)));
                }
                while (r.Read()) Add(r);
            }
            m_fields = new FieldsImpl(this);
        }

        private void Add(Microsoft.Data.Sqlite.SqliteDataReader r)
        {
            var row = new object[Names.Count];
            for (int i = 0; i < row.Length; i++) row[i] = Jet.FromSqlite(r.GetValue(i + 1), Types[i]);
            m_rows.Add(row);
            m_keys.Add(r.GetInt64(0));
        }

        /// <summary>The database, while both it and this recordset are open.</summary>
        private DatabaseImpl Db
        {
            get
            {
                Check();
                return m_db;
            }
        }

        public Fields Fields { get { Check(); return m_fields; } }

        public bool EOF { get { Check(); return m_pos >= m_rows.Count; } }

        public bool BOF { get { Check(); return m_pos < 0 || m_rows.Count == 0; } }

        public bool NoMatch { get; private set; }

        /// <summary>
        /// This is the full row count from the moment the recordset opens. In DAO, a dynaset or
        /// snapshot counts only the rows reached so far, until MoveLast.
        /// </summary>
        public int RecordCount { get { Check(); return m_rows.Count; } }

        public string Index { get; set; }

        public void MoveFirst()
        {
            Check();
            if (m_rows.Count == 0) throw NoCurrentRecord();
            m_buffer = null;
            m_pos = 0;
        }

        public void MoveLast(int Options = 0)
        {
            Check();
            if (m_rows.Count == 0) throw NoCurrentRecord();
            m_buffer = null;
            m_pos = m_rows.Count - 1;
        }

        public void MoveNext()
        {
            Check();
            if (m_pos >= m_rows.Count) throw NoCurrentRecord();
            m_buffer = null;
            m_pos++;
        }

        /// <summary>Moves to the first row that meets a Jet WHERE clause; SQLite evaluates it.</summary>
        public void FindFirst(string Criteria)
        {
            // FindFirst works here on any recordset, table-type included, while DAO raises 3251
            // for the Find methods on a table-type recordset.
            var values = new List<object>(m_values);
            string where = Jet.Translate(Criteria, m_parameters, values);
            var keys = new HashSet<long>();
            using (var cmd = Db.Command("SELECT " + Key + " FROM (" + m_source + ") WHERE " + where, values))
            using (var r = cmd.ExecuteReader())
            {
                while (r.Read()) keys.Add(r.GetInt64(0));
            }
            int found = m_keys.FindIndex(k => keys.Contains(k));
            NoMatch = found < 0;
            if (!NoMatch)
            {
                m_buffer = null;
                m_pos = found;
            }
        }

        /// <summary>Moves to the first row, in the order of the current Index, whose index fields compare as asked with the keys.</summary>
        public void Seek(string Comparison, object Key1, object Key2 = null, object Key3 = null, object Key4 = null,
            object Key5 = null, object Key6 = null, object Key7 = null, object Key8 = null, object Key9 = null,
            object Key10 = null, object Key11 = null, object Key12 = null, object Key13 = null)
        {
            // Seek here needs only a single-table source and an Index, so it also works on a
            // SELECT of one table. DAO allows Seek only on table-type recordsets and raises 3251
            // elsewhere.
            if (m_table == null || string.IsNullOrEmpty(Index)) throw Jet.Error(3251, "Operation is not supported for this type of object.");
            var keys = new[] { Key1, Key2, Key3, Key4, Key5, Key6, Key7, Key8, Key9, Key10, Key11, Key12, Key13 };
            List<int> cols = IndexColumns();
            var order = new List<int>();
            for (int i = 0; i < m_rows.Count; i++) order.Add(i);
            Comparison<int> byIndex = (a, b) =>
            {
                foreach (int c in cols)
                {
                    int d = Compare(m_rows[a][c], m_rows[b][c]);
                    if (d != 0) return d;
                }
                return a.CompareTo(b);
            };
            order.Sort(byIndex);
            if (Comparison.Trim() == "<" || Comparison.Trim() == "<=") order.Reverse();
            NoMatch = true;
            foreach (int i in order)
            {
                int d = 0;
                for (int k = 0; k < cols.Count && k < keys.Length && keys[k] != null && d == 0; k++) d = Compare(m_rows[i][cols[k]], keys[k]);
                bool ok;
                switch (Comparison.Trim())
                {
                    case "=": ok = d == 0; break;
                    case ">": ok = d > 0; break;
                    case ">=": ok = d >= 0; break;
                    case "<": ok = d < 0; break;
                    case "<=": ok = d <= 0; break;
                    default: throw Jet.Error(3001, "Invalid argument.");
                }
                if (ok)
                {
                    NoMatch = false;
                    m_buffer = null;
                    m_pos = i;
                    return;
                }
            }
        }

        /// <summary>The fields of the current Index: an index of the table by that name, the primary key, or a field of that name.</summary>
        private List<int> IndexColumns()
        {
            var names = new List<string>();
            using (var cmd = Db.Command("SELECT ii.name FROM pragma_index_list(@p0) il, pragma_index_info(il.name) ii WHERE il.name = @p1 COLLATE NOCASE OR il.name = @p2 COLLATE NOCASE ORDER BY ii.seqno",
                new object[] { m_table, Index, m_table + "_" + Index }))
            using (var r = cmd.ExecuteReader())
            {
                while (r.Read()) names.Add(r.GetString(0));
            }
            if (names.Count == 0 && Index.Equals("PrimaryKey", StringComparison.OrdinalIgnoreCase))
            {
                using (var cmd = Db.Command("SELECT name FROM pragma_table_info(@p0) WHERE pk > 0 ORDER BY pk", new object[] { m_table }))
                using (var r = cmd.ExecuteReader())
                {
                    while (r.Read()) names.Add(r.GetString(0));
                }
            }
            if (names.Count == 0) names.Add(Index);
            var cols = new List<int>();
            foreach (string n in names)
            {
                int c = Names.FindIndex(x => string.Equals(x, n, StringComparison.OrdinalIgnoreCase));
                if (c < 0) throw Jet.Error(3800, "'" + Index + "' is not an index in this table.");
                cols.Add(c);
            }
            return cols;
        }

        /// <summary>Jet's order: Null first, numbers by value, text without regard to case.</summary>
        private static int Compare(object a, object b)
        {
            bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
            if (na || nb) return na == nb ? 0 : (na ? -1 : 1);
            if (a is string || b is string) return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.OrdinalIgnoreCase);
            if (a is DateTime || b is DateTime) return Convert.ToDateTime(a).CompareTo(Convert.ToDateTime(b));
            if (a is bool) a = (bool)a ? -1 : 0;
            if (b is bool) b = (bool)b ? -1 : 0;
            return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
        }

        public void AddNew()
        {
            Writable();
            m_buffer = new object[Names.Count];
            for (int i = 0; i < m_buffer.Length; i++) m_buffer[i] = DBNull.Value;
            m_dirty = new bool[Names.Count];
            m_adding = true;
        }

        public void Edit()
        {
            Writable();
            if (m_pos < 0 || m_pos >= m_rows.Count) throw NoCurrentRecord();
            m_buffer = (object[])m_rows[m_pos].Clone();
            m_dirty = new bool[Names.Count];
            m_adding = false;
        }

        /// <summary>Writes the row being added or edited. As in DAO, the current row stays the one it was.</summary>
        public void Update(int UpdateType = 1, bool Force = false)
        {
            if (m_buffer == null) throw Jet.Error(3020, "Update or CancelUpdate without AddNew or Edit.");
            var cols = new List<string>();
            var values = new List<object>();
            for (int i = 0; i < Names.Count; i++)
            {
                if (!m_dirty[i]) continue;
                cols.Add(Jet.Quote(Names[i]));
                values.Add(m_buffer[i]);
            }
            long key;
            if (m_adding)
            {
                var ps = new List<string>();
                for (int i = 0; i < values.Count; i++) ps.Add("@p" + i);
                string sql = cols.Count == 0
                    ? "INSERT INTO " + Jet.Quote(m_table) + " DEFAULT VALUES"
                    : "INSERT INTO " + Jet.Quote(m_table) + " (" + string.Join(", ", cols) + ") VALUES (" + string.Join(", ", ps) + ")";
                Execute(sql, values);
                using (var cmd = Db.Command("SELECT last_insert_rowid()")) key = (long)cmd.ExecuteScalar();
            }
            else
            {
                key = m_keys[m_pos];
                if (cols.Count > 0)
                {
                    var sets = new List<string>();
                    for (int i = 0; i < cols.Count; i++) sets.Add(cols[i] + " = @p" + i);
                    values.Add(key);
                    Execute("UPDATE " + Jet.Quote(m_table) + " SET " + string.Join(", ", sets) + " WHERE _rowid_ = @p" + (values.Count - 1), values);
                }
            }
            // The row is read back, so defaults, the counter and SQLite's conversions show.
            var row = new object[Names.Count];
            using (var cmd = Db.Command("SELECT * FROM " + Jet.Quote(m_table) + " WHERE _rowid_ = @p0", new object[] { key }))
            using (var r = cmd.ExecuteReader())
            {
                r.Read();
                for (int i = 0; i < row.Length; i++)
                {
                    int c;
                    try { c = r.GetOrdinal(Names[i]); }
                    catch (IndexOutOfRangeException) { row[i] = m_buffer[i]; continue; }
                    row[i] = Jet.FromSqlite(r.GetValue(c), Types[i]);
                }
            }
            if (m_adding)
            {
                m_rows.Add(row);
                m_keys.Add(key);
            }
            else
            {
                m_rows[m_pos] = row;
            }
            m_buffer = null;
        }

        /// <summary>Deletes the current row; the row after it becomes the current one.</summary>
        public void Delete()
        {
            Writable();
            if (m_pos < 0 || m_pos >= m_rows.Count) throw NoCurrentRecord();
            Execute("DELETE FROM " + Jet.Quote(m_table) + " WHERE _rowid_ = @p0", new List<object> { m_keys[m_pos] });
            // The row that followed, or EOF, is now current. In DAO the deleted row stays current
            // until a move, so the usual Delete-then-MoveNext loop skips a row here.
            m_rows.RemoveAt(m_pos);
            m_keys.RemoveAt(m_pos);
        }

        private void Execute(string sql, List<object> values)
        {
            using (var cmd = Db.Command(sql, values))
            {
                // Any SQLite failure, a NOT NULL one included, comes out as 3022. DAO gives 3022
                // only for duplicate values in an index or key, and other numbers for cases such
                // as a Required field left Null.
                try { cmd.ExecuteNonQuery(); }
                catch (Microsoft.Data.Sqlite.SqliteException ex) { throw Jet.Error(3022, ex.Message); }
            }
        }

        private void Writable()
        {
            Check();
            if (m_table == null) throw Jet.Error(3027, "Cannot update. Database or object is read-only.");
        }

        internal object Get(int i)
        {
            Check();
            if (m_buffer != null) return m_buffer[i];
            if (m_pos < 0 || m_pos >= m_rows.Count) throw NoCurrentRecord();
            return m_rows[m_pos][i];
        }

        internal void Set(int i, object value)
        {
            if (m_buffer == null) throw Jet.Error(3020, "Update or CancelUpdate without AddNew or Edit.");
            m_buffer[i] = value == null ? DBNull.Value : value;
            m_dirty[i] = true;
        }

        public void Close()
        {
            Check();
            m_db = null;
        }

        private void Check()
        {
            if (m_db == null || m_db.Connection == null) throw Jet.Error(3420, "Object invalid or no longer set.");
        }

        private static Exception NoCurrentRecord()
        {
            return Jet.Error(3021, "No current record.");
        }
    }

    /// <summary>The fields of a recordset (reading and writing the current row) or of a table or index definition.</summary>
    public class FieldsImpl : Fields
    {
        private readonly RecordsetImpl m_rs;
        private readonly TableDefImpl m_table;
        internal readonly List<FieldImpl> Items = new List<FieldImpl>();

        internal FieldsImpl(RecordsetImpl rs)
        {
            m_rs = rs;
            for (int i = 0; i < rs.Names.Count; i++) Items.Add(new FieldImpl(rs, i));
        }

        internal FieldsImpl(TableDefImpl table) { m_table = table; }

        public int Count { get { return Items.Count; } }

        public Field this[object Item]
        {
            get
            {
                if (Item is string s)
                {
                    return Items.Find(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw Jet.Error(3265, "Item not found in this collection.");
                }
                int i = Convert.ToInt32(Item);
                if (i < 0 || i >= Items.Count) throw Jet.Error(3265, "Item not found in this collection.");
                return Items[i];
            }
        }

        public void Append(object Object)
        {
            var field = (FieldImpl)Object;
            if (m_table == null) throw Jet.Error(3219, "Invalid operation.");
            if (Items.Exists(f => string.Equals(f.Name, field.Name, StringComparison.OrdinalIgnoreCase)))
            {
                throw Jet.Error(3191, "Cannot define field more than once.");
            }
            m_table.AddField(field);
            Items.Add(field);
        }
    }

    public class FieldImpl : Field
    {
        private readonly RecordsetImpl m_rs;
        private readonly int m_index;

        internal FieldImpl(RecordsetImpl rs, int index)
        {
            m_rs = rs;
            m_index = index;
            Name = rs.Names[index];
            // Only the name and type are copied, so Size, Required, DefaultValue and Attributes
            // keep their defaults, while a DAO field reports the column's own settings.
            Type = rs.Types[index];
        }

        internal FieldImpl(string name, DataTypeEnum type, int size)
        {
            Name = name;
            Type = type;
            Size = size;
        }

        internal DataTypeEnum Type;
        internal int Size;

        public string Name { get; set; }

        public object Value
        {
            get { return m_rs != null ? m_rs.Get(m_index) : throw Jet.Error(3219, "Invalid operation."); }
            set
            {
                if (m_rs == null) throw Jet.Error(3219, "Invalid operation.");
                m_rs.Set(m_index, value);
            }
        }

        public int Attributes { get; set; }
        public short OrdinalPosition { get; set; }
        public bool Required { get; set; }
        public object DefaultValue { get; set; }
        public string ValidationRule { get; set; }
        public string ValidationText { get; set; }
    }
}
