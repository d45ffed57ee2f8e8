' Describes a table column, either by wrapping an existing IColumn in RawColumn or by standing
' alone with values set by one of three constructors. While RawColumn is set, uniqueness,
' clustering, BK, default, foreign key, collation and computed expression come from it. Without
' it, members backed by a private field return that field, and the others return Nothing.
' Nullability defers to the wrapped column only when that column carries a null/not-null
' constraint. The primary-key flag is always local.
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule

''' <summary>
''' Columna de esquema.
''' </summary>
Public Class SchemaColumn
    Inherits Object
    Implements IColumn

    ''' <summary>
    ''' Columna base.
    ''' </summary>
    Public Property RawColumn As IColumn

    ''' <summary>
    ''' This class never assigns the property, so it stays Nothing; IsNotNull reads the wrapped
    ''' column's constraint instead.
    ''' </summary>
    Public ReadOnly Property NullNotNullConstraint As INullNotNullConstraint Implements IColumn.NullNotNullConstraint

    Public ReadOnly Property CollationName As String Implements IColumn.CollationName
        Get
            Return RawColumn?.CollationName
        End Get
    End Property

    ''' <summary>
    ''' Identity-column form: the name is first passed as both name and type, then the type is
    ''' replaced. For example, New("Id", True) gives Name "Id", ColumnDataType "autoincrement",
    ''' IsNotNull True, IsPK True and IsClustered True.
    ''' </summary>
    Public Sub New(identityColumn As String, isClustered As Boolean)
        Me.New(identityColumn, identityColumn, True, False)
        _ColumnDataType = "autoincrement"
        IsPrimaryKey = True
        _IsClustered = isClustered
    End Sub

    Public Sub New(columnName As String, dataType As String, isNotNull As Boolean, isBk As Boolean)

        _Name = columnName
        _ColumnDataType = dataType
        _IsNotNull = isNotNull
        _IsBk = isBk

    End Sub


    ''' <summary>
    ''' Builds from a schema-table row. The data type is stored as the full .NET type name, such as
    ''' "System.Int32", and not-null is the inverse of the row's allow-null flag.
    ''' </summary>
    Public Sub New(schemaRow As DataRow, sqlDialect As SqlDialect)

        _Name = schemaRow.GetItem(Of String)("ColumnName")
        _ColumnDataType = schemaRow.DataTypeTypeFromSchemaRow.FullName

        _IsNotNull = Not schemaRow.SchemaAllowDBNull

    End Sub

    Public ReadOnly Property ForeignKey As IForeignConstraint Implements IColumn.ForeignKey
        Get
            Return RawColumn?.ForeignKey
        End Get
    End Property

    Private _Name As String
    Public Function Name() As String Implements IColumn.Name
        Return _Name
    End Function

    Private _ColumnDataType As String
    Public Function ColumnDataType() As String Implements IColumn.ColumnDataType
        Return _ColumnDataType
    End Function

    Public ReadOnly Property TryNetDataType As Type
        Get
            Dim dataType = ColumnDataType().ToDataType
            Return dataType.NetType
        End Get
    End Property



    ''' <summary>
    ''' Only the identity constructor sets this field within the class. IsPK returns it even when
    ''' RawColumn is set.
    ''' </summary>
    Friend IsPrimaryKey As Boolean

    Public Function IsPK() As Boolean Implements IColumn.IsPK
        Return IsPrimaryKey
    End Function

    Public Function IsFK() As Boolean Implements IColumn.IsFK
        Return Me.ForeignKey IsNot Nothing
    End Function

    Private _IsNotNull As Boolean
    Public Function IsNotNull() As Boolean Implements IColumn.IsNotNull
        ' A constraint on the wrapped column overrides the local flag. A wrapped column without
        ' one falls back to the constructor value.
        If RawColumn?.NullNotNullConstraint IsNot Nothing Then
            Return RawColumn.NullNotNullConstraint.IsNotNull
        Else
            Return _IsNotNull
        End If
    End Function

    Public ReadOnly Property AllowDbNull As Boolean
        Get
            Return Not IsNotNull()
        End Get
    End Property

    Private _IsUnique As Boolean
    Public Function IsUnique() As Boolean Implements IColumn.IsUnique
        ' With no wrapped column this returns _IsUnique, which no constructor here sets, so it is
        ' False.
        If RawColumn IsNot Nothing Then
            Return RawColumn.IsUnique
        Else
            Return _IsUnique
        End If
    End Function

    Public Function DefaultValue() As String Implements IColumn.DefaultValue
        Return RawColumn?.DefaultValue
    End Function

    Public Function IsNonUnique() As Boolean Implements IColumn.IsNonUnique
        If RawColumn IsNot Nothing Then
            Return RawColumn.IsNonUnique
        Else
            Return _IsUnique
        End If
    End Function

    Private _IsClustered As Boolean
    Public Function IsClustered() As Boolean Implements IColumn.IsClustered
        If RawColumn IsNot Nothing Then
            Return RawColumn.IsClustered
        Else
            Return _IsClustered
        End If
    End Function

    Public Function ComputedExpression() As IExpression Implements IColumn.ComputedExpression
        Return RawColumn?.ComputedExpression()
    End Function

    Private _IsBk As Boolean = False
    Public Function IsBk() As Boolean Implements IColumn.IsBK
        ' The wrapped column's value wins; otherwise the value comes from the four-argument
        ' constructor, and it is False for the other two.
        If RawColumn IsNot Nothing Then
            Return RawColumn.IsBK
        Else
            Return _IsBk
        End If
    End Function

End Class
