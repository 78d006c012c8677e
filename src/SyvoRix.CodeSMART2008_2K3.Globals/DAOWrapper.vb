' Thin shared wrappers over DAO that fill in optional COM arguments and set up new fields, indexes
' and table definitions in one call each. The short overloads delegate to the full ones with fixed
' defaults. New fields and indexes are appended to the given TableDef at once.
Option Strict On
Option Explicit On 

Imports System.Reflection
Imports DAO

Public Class DAOWrapper
  Public Shared Function OpenRecordset(ByVal dbX As DAO.Database, ByVal OpenString As String, ByVal RecordsetType As RecordsetTypeEnum) As DAO.Recordset
    ' Missing.Value leaves the last two optional DAO arguments at their library defaults.
    Return dbX.OpenRecordset(OpenString, RecordsetType, Missing.Value, Missing.Value)
  End Function
  Public Shared Function OpenTable(ByVal dbX As DAO.Database, ByVal Name As String, ByVal RecordsetType As RecordsetTypeEnum) As DAO.Recordset
    Return dbX.OpenTable(Name, RecordsetType)
  End Function

  Public Shared Sub UpdateRecordset(ByVal rsX As DAO.Recordset)
    rsX.Update(1, False)
  End Sub

  Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean)
    CreateField(tableX, Name, DataType, Size, Attributes, Required, "", "", "")
  End Sub
  Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean, ByVal DefaultValue As String, ByVal ValidationRule As String, ByVal ValidationText As String)
    Dim fldX As DAO.Field
    ' The current field count becomes the new field's ordinal, which places it after the existing
    ' ones: a table with 3 fields gives the new field position 3.
    Dim OrdinalPosition As Short = CShort(tableX.Fields.Count)

    fldX = tableX.CreateField(Name, DataType, Size)
    With fldX
      .Attributes = Attributes
      .OrdinalPosition = OrdinalPosition
      .Required = Required
      .DefaultValue = DefaultValue
      .ValidationRule = ValidationRule
      .ValidationText = ValidationText
    End With
    tableX.Fields.Append(fldX)
  End Sub
  Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DataTypeEnum, ByVal Size As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean)
    ' Defaults used: no attributes, not clustered, Required True and IgnoreNulls False.
    CreateIndex(tableX, Name, DataType, Size, 0, Primary, Unique, False, True, False)
  End Sub

  ''' <summary>
  ''' Builds a single-field index whose field is created under the index's own Name, so the index
  ''' name must match the column it covers.
  ''' </summary>
  Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean, ByVal Clustered As Boolean, ByVal Required As Boolean, ByVal IgnoreNulls As Boolean)
    Dim idxX As DAO.Index
    Dim fldX As DAO.Field
    Dim flds As DAO.IndexFields

    With tableX
      idxX = .CreateIndex(Name)
      With idxX
        .Primary = Primary
        .Unique = Unique
        .Clustered = Clustered
        .Required = Required
        .IgnoreNulls = IgnoreNulls
        fldX = .CreateField(Name, DataType, Size)
        fldX.Attributes = Attributes
        flds = CType(.Fields, DAO.IndexFields)
        flds.Append(fldX)
      End With
      .Indexes.Append(idxX)
    End With
  End Sub

  Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String, ByVal Attributes As Integer, ByVal Source As String, ByVal Connect As String) As DAO.TableDef
    Return dbX.CreateTableDef(Name, Attributes, Source, Connect)
  End Function

  Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String) As DAO.TableDef
    ' Uses no attributes and empty source and connect strings.
    Return CreateTableDef(dbX, Name, 0, "", "")
  End Function
End Class
