''' <summary>
''' Describes a field by name, SQL type name, nullability and identity. FieldInfo fills these once
''' from a DataColumn, taking the type from SqlType, nullability from AllowDBNull and identity from
''' AutoIncrement.
''' </summary>
Public Interface IFieldInfo

    ReadOnly Property Name As String

    ReadOnly Property DataType As String

    ReadOnly Property IsNullable As Boolean

    ReadOnly Property IsIdentity As Boolean

End Interface

Public Class FieldInfo
    Implements IFieldInfo

    Public ReadOnly Property Name As String Implements IFieldInfo.Name

    Public ReadOnly Property DataType As String Implements IFieldInfo.DataType

    Public ReadOnly Property IsNullable As Boolean Implements IFieldInfo.IsNullable

    Public ReadOnly Property IsIdentity As Boolean Implements IFieldInfo.IsIdentity

    Public Sub New(col As DataColumn)
        Name = col.ColumnName
        DataType = col.SqlType()
        IsNullable = col.AllowDBNull
        IsIdentity = col.AutoIncrement
    End Sub

End Class
