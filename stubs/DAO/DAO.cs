// Stand-in for DAO/Jet (the DAO 3.6 database engine the add-ins keep their data in), over SQLite.
// Jet and DAO can't be had here. This assembly gives the DAO names the files use, with only the
// members they call, written from those callers; storage and SQL go to SQLite through
// Microsoft.Data.Sqlite (see Engine.cs). The DAO360 namespace is a second name the files import
// for the same library.
using System.Collections;
using System.Runtime.InteropServices;

namespace DAO
{
    public enum RecordsetTypeEnum { dbOpenTable = 1, dbOpenDynaset = 2, dbOpenSnapshot = 4 }
    public enum RecordsetOptionEnum { dbConsistent = 32 }
    public enum LockTypeEnum { dbOptimistic = 3 }
    public enum UpdateTypeEnum { dbUpdateRegular = 1 }
    public enum UpdateCriteriaEnum { dbCriteriaKey = 1 }
    public enum FieldAttributeEnum { dbFixedField = 1, dbVariableField = 2, dbAutoIncrField = 16 }
    public enum DataTypeEnum
    {
        dbBoolean = 1, dbByte = 2, dbInteger = 3, dbLong = 4, dbCurrency = 5, dbSingle = 6,
        dbDouble = 7, dbDate = 8, dbBinary = 9, dbText = 10, dbLongBinary = 11, dbMemo = 12
    }

    /// <summary>
    /// None of these GUIDs is an interface ID that DAO 3.6 registers. A caller that asks COM for
    /// one of DAO's own interfaces by its ID will not get these types, though the names match
    /// DAO's.
    /// </summary>
    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e01")]
    public interface _DBEngine
    {
        Workspaces Workspaces { get; }
        Workspace CreateWorkspace(string Name, string UserName, string Password, object UseType = null);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e02")]
    public interface Workspaces
    {
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e03")]
    public interface Workspace
    {
        Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e04")]
    public interface Database
    {
        string Name { get; }
        TableDefs TableDefs { get; }
        Properties Properties { get; }
        Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null);
        Recordset OpenTable(string Name, object Options = null);
        TableDef CreateTableDef(object Name = null, object Attributes = null, object SourceTableName = null, object Connect = null);
        QueryDef CreateQueryDef(object Name = null, object SQLText = null);
        Property CreateProperty(object Name = null, object Type = null, object Value = null, object DDL = null);
        void Close();
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e05")]
    public interface Recordset
    {
        Fields Fields { get; }
        bool EOF { get; }
        bool BOF { get; }
        bool NoMatch { get; }
        int RecordCount { get; }
        string Index { get; set; }
        void MoveFirst();
        void MoveLast(int Options = 0);
        void MoveNext();
        void FindFirst(string Criteria);
        void Seek(string Comparison, object Key1, object Key2 = null, object Key3 = null, object Key4 = null,
            object Key5 = null, object Key6 = null, object Key7 = null, object Key8 = null, object Key9 = null,
            object Key10 = null, object Key11 = null, object Key12 = null, object Key13 = null);
        void AddNew();
        void Edit();
        void Update(int UpdateType = 1, bool Force = false);
        void Delete();
        void Close();
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e06")]
    public interface Fields
    {
        int Count { get; }
        Field this[object Item] { get; }
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e07")]
    public interface Field
    {
        string Name { get; set; }
        object Value { get; set; }
        int Attributes { get; set; }
        short OrdinalPosition { get; set; }
        bool Required { get; set; }
        object DefaultValue { get; set; }
        string ValidationRule { get; set; }
        string ValidationText { get; set; }
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e08")]
    public interface TableDefs : IEnumerable
    {
        TableDef this[object Item] { get; }
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e09")]
    public interface TableDef
    {
        string Name { get; set; }
        Fields Fields { get; }
        Indexes Indexes { get; }
        string ValidationRule { get; set; }
        string ValidationText { get; set; }
        Field CreateField(object Name = null, object Type = null, object Size = null);
        Index CreateIndex(object Name = null);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0a")]
    public interface Indexes
    {
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0b")]
    public interface Index
    {
        string Name { get; set; }
        bool Primary { get; set; }
        bool Unique { get; set; }
        bool Clustered { get; set; }
        bool Required { get; set; }
        bool IgnoreNulls { get; set; }
        object Fields { get; }
        Field CreateField(object Name = null, object Type = null, object Size = null);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0c")]
    public interface IndexFields
    {
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0d")]
    public interface QueryDef
    {
        Parameters Parameters { get; }
        Recordset OpenRecordset(object Type = null, object Options = null, object LockEdit = null);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0e")]
    public interface Parameters
    {
        Parameter this[object Item] { get; }
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e0f")]
    public interface Parameter
    {
        object Value { get; set; }
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e10")]
    public interface Properties
    {
        Property this[object Item] { get; }
        void Append(object Object);
    }

    [ComVisible(true), Guid("5b7a0c2e-3f0d-4d8e-9a51-6a2f3c1d0e11")]
    public interface Property
    {
        string Name { get; set; }
        object Value { get; set; }
    }
}

namespace DAO360
{
    /// <summary>The files import this name for the DAO library as well; the types are in DAO.</summary>
    public static class Library
    {
    }
}
