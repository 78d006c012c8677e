// Stand-in for DAO/Jet over SQLite: table definitions, their fields and indexes.
// A new TableDef collects its fields and indexes and becomes a table (CREATE TABLE, CREATE INDEX)
// when it is appended to TableDefs; a field or index appended to an existing table is added to it
// at once (ALTER TABLE ADD COLUMN, CREATE INDEX).
using System;
using System.Collections;
using System.Collections.Generic;

namespace DAO
{
    public class TableDefsImpl : TableDefs
    {
        private readonly DatabaseImpl m_db;

        internal TableDefsImpl(DatabaseImpl db) { m_db = db; }

        public TableDef this[object Item]
        {
            get
            {
                List<string> names = m_db.TableNames();
                string name = Item is string s ? names.Find(n => string.Equals(n, s, StringComparison.OrdinalIgnoreCase)) : null;
                if (!(Item is string))
                {
                    int i = Convert.ToInt32(Item);
                    if (i >= 0 && i < names.Count) name = names[i];
                }
                if (name == null) throw Jet.Error(3265, "Item not found in this collection.");
                return new TableDefImpl(m_db, name, true);
            }
        }

        public void Append(object Object)
        {
            ((TableDefImpl)Object).Create();
        }

        public IEnumerator GetEnumerator()
        {
            var items = new List<TableDef>();
            foreach (string name in m_db.TableNames()) items.Add(new TableDefImpl(m_db, name, true));
            return items.GetEnumerator();
        }
    }

    public class TableDefImpl : TableDef
    {
        private readonly DatabaseImpl m_db;
        private bool m_exists;
        private readonly FieldsImpl m_fields;
        private readonly IndexesImpl m_indexes;

        internal TableDefImpl(DatabaseImpl db, string name, bool exists)
        {
            m_db = db;
            Name = name;
            m_exists = exists;
            m_fields = new FieldsImpl(this);
            m_indexes = new IndexesImpl(this);
            // Only the columns' names and types are loaded, with Size 0, and Indexes starts empty,
            // while DAO lists an existing table's indexes.
            if (exists)
            {
                foreach (var col in db.Columns(name)) m_fields.Items.Add(new FieldImpl(col.Key, Jet.TypeOf(col.Value), 0));
            }
        }

        public string Name { get; set; }
        public Fields Fields { get { return m_fields; } }
        public Indexes Indexes { get { return m_indexes; } }
        /// <summary>
        /// ValidationRule and ValidationText are only stored here, while DAO enforces the rule on
        /// writes.
        /// </summary>
        public string ValidationRule { get; set; }
        public string ValidationText { get; set; }

        public Field CreateField(object Name = null, object Type = null, object Size = null)
        {
            return new FieldImpl(Jet.Text(Name), Type == null || Type == System.Type.Missing ? DataTypeEnum.dbText : (DataTypeEnum)Convert.ToInt32(Type),
                Size == null || Size == System.Type.Missing ? 0 : Convert.ToInt32(Size));
        }

        public Index CreateIndex(object Name = null)
        {
            return new IndexImpl(Jet.Text(Name));
        }

        private static string Column(FieldImpl f)
        {
            string sql = Jet.Quote(f.Name) + " ";
            if ((f.Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0) return sql + "INTEGER PRIMARY KEY AUTOINCREMENT";
            sql += Jet.Declare(f.Type, f.Size);
            string def = Jet.Text(f.DefaultValue);
            if (def.Length > 0) sql += " DEFAULT (" + Jet.Translate(def, null, null) + ")";
            return sql;
        }

        internal void AddField(FieldImpl field)
        {
            if (!m_exists) return;
            // Required is not applied to a field appended to an existing table, though Create
            // applies it and DAO would set it.
            Run("ALTER TABLE " + Jet.Quote(Name) + " ADD COLUMN " + Column(field));
        }

        internal void AddIndex(IndexImpl index)
        {
            if (!m_exists) return;
            var cols = new List<string>();
            foreach (FieldImpl f in index.FieldList.Items) cols.Add(Jet.Quote(f.Name));
            // Primary only adds UNIQUE, and IgnoreNulls, Required and Clustered go unused, while
            // in DAO a Primary index makes the table's primary key.
            Run("CREATE " + (index.Unique || index.Primary ? "UNIQUE " : "") + "INDEX " + Jet.Quote(Name + "_" + index.Name)
                + " ON " + Jet.Quote(Name) + " (" + string.Join(", ", cols) + ")");
        }

        internal void Create()
        {
            if (m_exists) throw Jet.Error(3012, "Object '" + Name + "' already exists.");
            if (m_db.ObjectType(Name) != null) throw Jet.Error(3010, "Table '" + Name + "' already exists.");
            var cols = new List<string>();
            foreach (FieldImpl f in m_fields.Items)
            {
                cols.Add(Column(f) + (f.Required && (f.Attributes & (int)FieldAttributeEnum.dbAutoIncrField) == 0 ? " NOT NULL" : ""));
            }
            Run("CREATE TABLE " + Jet.Quote(Name) + " (" + string.Join(", ", cols) + ")");
            m_exists = true;
            foreach (IndexImpl index in m_indexes.Items) AddIndex(index);
        }

        private void Run(string sql)
        {
            using (var cmd = m_db.Command(sql))
            {
                cmd.ExecuteNonQuery();
            }
        }
    }

    public class IndexesImpl : Indexes
    {
        private readonly TableDefImpl m_table;
        internal readonly List<IndexImpl> Items = new List<IndexImpl>();

        internal IndexesImpl(TableDefImpl table) { m_table = table; }

        public void Append(object Object)
        {
            var index = (IndexImpl)Object;
            m_table.AddIndex(index);
            Items.Add(index);
        }
    }

    public class IndexImpl : Index
    {
        internal readonly IndexFieldsImpl FieldList = new IndexFieldsImpl();

        internal IndexImpl(string name) { Name = name; }

        public string Name { get; set; }
        public bool Primary { get; set; }
        public bool Unique { get; set; }
        public bool Clustered { get; set; }
        public bool Required { get; set; }
        public bool IgnoreNulls { get; set; }

        public object Fields
        {
            get { return FieldList; }
        }

        public Field CreateField(object Name = null, object Type = null, object Size = null)
        {
            return new FieldImpl(Jet.Text(Name), Type == null || Type == System.Type.Missing ? DataTypeEnum.dbText : (DataTypeEnum)Convert.ToInt32(Type), 0);
        }
    }

    public class IndexFieldsImpl : IndexFields
    {
        internal readonly List<FieldImpl> Items = new List<FieldImpl>();

        public void Append(object Object) { Items.Add((FieldImpl)Object); }
    }
}
