' Thin static helpers over DAO that open recordsets and tables, commit recordset edits and build
' table definitions with fields and single-field indexes. The shorter overloads pass fixed
' defaults to the full ones. Fields and indexes are appended to the given TableDef, while the
' TableDef from CreateTableDef is returned without being appended to any collection.
Imports DAO

Public Class DAOWrapper

    ' Purpose : A collection of helper functions for using DAO objects

    Public Shared Function OpenRecordset(ByVal dbX As DAO.Database, ByVal OpenString As String, ByVal RecordsetType As DAO.RecordsetTypeEnum) As DAO.Recordset

        Return dbX.OpenRecordset(OpenString, RecordsetType)

    End Function

    Public Shared Function OpenTable(ByVal dbX As DAO.Database, ByVal Name As String, ByVal RecordsetType As DAO.RecordsetTypeEnum) As DAO.Recordset

        Return dbX.OpenTable(Name, RecordsetType)

    End Function


    Public Shared Sub UpdateRecordset(ByVal rsX As DAO.Recordset)

        ' Passing True for Force writes the edit even if another user changed the record in the
        ' meantime.
        rsX.Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)

    End Sub

    Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean)

        ' DefaultValue, ValidationRule and ValidationText all default to empty strings.
        CreateField(tableX, Name, DataType, Size, Attributes, Required, "", "", "")

    End Sub

    Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean, ByVal DefaultValue As String, ByVal ValidationRule As String, ByVal ValidationText As String)

        Dim fieldX As DAO.Field

        fieldX = tableX.CreateField(Name, DataType, Size)
        fieldX.Attributes = Attributes
        ' The ordinal equals the current field count, which puts the new field after the existing
        ' ones. With three fields already present, it gets position 3.
        fieldX.OrdinalPosition = CShort(tableX.Fields.Count)
        fieldX.Required = Required
        fieldX.DefaultValue = DefaultValue
        fieldX.ValidationRule = ValidationRule
        fieldX.ValidationText = ValidationText

        ' The field joins the table only here, so the ordinal above is the count before the
        ' append.
        tableX.Fields.Append(fieldX)

    End Sub

    Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean)

        ' The defaults are Attributes 0, not clustered, Required True and IgnoreNulls False.
        CreateIndex(tableX, Name, DataType, Size, 0, Primary, Unique, False, True, False)

    End Sub

    Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean, ByVal Clustered As Boolean, ByVal Required As Boolean, ByVal IgnoreNulls As Boolean)

        Dim indexX As DAO.Index
        Dim fieldX As DAO.Field
        Dim indexXtra As DAO.Index

        indexX = tableX.CreateIndex(Name)
        indexX.Primary = Primary
        indexX.Unique = Unique
        indexX.Clustered = Clustered
        indexX.Required = Required
        indexX.IgnoreNulls = IgnoreNulls

        indexXtra = indexX
        ' The index field takes the index's own name. CreateIndex(t, "ID", ...) therefore indexes
        ' the column "ID", which must be a field of the table.
        fieldX = indexXtra.CreateField(Name, DataType, Size)
        fieldX.Attributes = Attributes
        CType(indexXtra.Fields, DAO.IndexFields).Append(fieldX)

        ' The field must be appended to the index before the index is appended to the table.
        tableX.Indexes.Append(indexX)

    End Sub

    Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String, ByVal Attributes As Integer, ByVal Source As String, ByVal Connect As String) As DAO.TableDef

        Return dbX.CreateTableDef(Name, Attributes, Source, Connect)

    End Function

    Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String) As DAO.TableDef

        ' The defaults are Attributes 0 and empty Source and Connect strings.
        Return CreateTableDef(dbX, Name, 0, "", "")

    End Function

End Class
