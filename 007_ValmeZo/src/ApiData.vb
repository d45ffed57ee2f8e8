' Describes one node of an API data tree: a leaf column bound to an expression, or a directory
' whose DirectoryKind says how its children are shaped. Children come from Items, or from
' ReferencedEntity's items when that is set. Columns, IsDimension and DecodeDictionary all read
' through ActualItems, so a reference behaves like the entity it points to. A leaf's backing table
' column is resolved through its expression and drives IsDataNullable.
Option Explicit On
Imports Sydadex.Sql
Imports ValmeZo

Public Class ApiData
    Implements IApiData
    Public ReadOnly Property IsDirectory As Boolean Implements IApiData.IsDirectory
        Get
            ' Any kind other than NoDirectory counts as a directory, so it is treated as a
            ' container rather than a column.
            Return Me.DirectoryKind <> ApiDirectoryKind.NoDirectory
        End Get
    End Property
    Public Property DirectoryKind As ApiDirectoryKind Implements IApiData.DirectoryKind
    Public Property Predicate As IExpression Implements IApiData.Predicate
    Public Property Expression As IExpression Implements IApiData.Expression
    Public Property Visible As Boolean = True Implements IApiData.Visible
    Public Property Name As String Implements IApiData.Name
    Public Property IsDescending As Boolean? Implements IApiData.IsDescending
    Public Property OrderPosition As Integer? Implements IApiData.OrderPosition
    Public Property TopFilter As TopFilter
    ''' <summary>
    ''' Returns Nothing when there is no predicate, and the plain rendered text when there are no
    ''' variables; only otherwise is the text parsed again so the variables can be applied and
    ''' rendered back.
    ''' </summary>
    Friend Function PredicateSql(variables As IEnumerable(Of ISqlVariable)) As String
        Dim ps = Predicate?.RenreVo
        If ps.IsNullOrEmpty Or variables.IsNullOrEmpty Then Return ps
        Return ps.ToExpression.ApplyVariables(variables).RenreVo
    End Function
    ''' <summary>
    ''' Rekeys an input from API column names to main-table column names. Keys with no matching
    ''' column in ActualItems, and columns whose business item is not a column of mainTable, are
    ''' dropped. A Nothing input gives an empty dictionary.
    ''' </summary>
    Public Function DecodeDictionary(dic As ObjectDictionary, mainTable As ITable) As ObjectDictionary
        Dim output As New ObjectDictionary
        If dic IsNot Nothing Then
            For Each col In Me.Columns
                Dim nombre = col.Name
                Dim bi = col.Expression?.BusinessItem
                If dic.ContainsKey(nombre) Then
                    If bi.IsColumnFrom(mainTable) Then
                        ' The output key is the last part returned by
                        ' DividePorPuntosConsiderandoCorchetes for the definition's column name.
                        Dim Campo = bi.Definition.ColumnName.DividePorPuntosConsiderandoCorchetes.Last
                        output.Add(Campo, dic(nombre))
                    End If
                End If
            Next
        End If
        Return output
    End Function
    Public ReadOnly Property IsDimension As Boolean
        Get
            If Me.IsDirectory Then Return False
            Return (Me.Expression?.BusinessItem?.EsDimension).ByDefaultFalse
        End Get
    End Property
    Public ReadOnly Property Columns As IEnumerable(Of ApiData)
        Get
            Return Me.ActualItems.EmptyIfNull.Where(Function(i) Not i.IsDirectory).Cast(Of ApiData)
        End Get
    End Property
    Public Property Top As Integer? Implements IApiData.Top
    Public Property IsNullable As Boolean? Implements IApiData.IsNullable
    Public Function IsDataNullable() As Boolean Implements IApiData.IsDataNullable
        Dim c = Me.TableColumn
        ' An explicitly set IsNullable wins; otherwise the table column decides, and with no table
        ' column a value is nullable only when the expression has no business item.
        If Not Me.IsNullable.IsNull Then Return Me.IsNullable
        If c IsNot Nothing Then
            Return c.IsNullable
        Else
            Return Me.Expression.BusinessItem Is Nothing
        End If
    End Function
    Public Function TableColumn() As ICommonTableColumn Implements IApiData.TableColumn
        Dim expr = Expression
        If expr IsNot Nothing Then
            If expr.IsBusinessItem Then
                ' A business item is swapped for its definition so that business items and plain
                ' column expressions resolve the same way.
                expr = expr.BusinessItem.Definition
            End If
            If expr.IsColumnName Then
                Dim c = expr.TableColumns.Single
                If c?.Table IsNot Nothing Then
                    ' Looks the column up again in its own table's column list by EsEquivalente
                    ' name, returning that entry or Nothing when none matches.
                    Return c.Table.TableColumns.Where(Function(tc) tc.Name.EsEquivalente(c.Name)).FirstOrDefault
                End If
            End If
        End If
        Return Nothing
    End Function
    Public Function GetClassDefinition(lang As GeneratorLanguages) As String Implements IApiData.GetClassDefinition
        Return LanguageGenerator.Create(lang).GetClassDefinition(Me)
    End Function

    Public ReadOnly Property IsEntity As Boolean Implements IApiData.IsEntity
        Get
            Return Not EntityName.IsNullOrEmpty
        End Get
    End Property

    Public Property EntityName As String Implements IApiData.EntityName
    Public ReadOnly Property FullEntityName As String Implements IApiData.FullEntityName
        Get
            ' For example, an EntityArray whose EntityName is Order gives Array<Order>, and
            ' NoDirectory gives an empty string.
            Select Case Me.DirectoryKind
                Case ApiDirectoryKind.Scalar
                    Return "Scalar"
                Case ApiDirectoryKind.ScalarArray
                    Return "Array<Scalar>"
                Case ApiDirectoryKind.Entity
                    Return EntityName
                Case ApiDirectoryKind.EntityArray
                    Return $"Array<{EntityName}>"
                Case ApiDirectoryKind.Dictionary
                    Return "Dictionary"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    Public Property ReferencedEntityName As String Implements IApiData.ReferencedEntityName
    Public Property ReferencedEntity As ApiData

    Public ReadOnly Property ActualItems As IEnumerable(Of IApiData) Implements IApiData.ActualItems
        Get
            Dim ent = Me.ReferencedEntity
            If ent Is Nothing Then
                ' With a reference set, the lookup recurses, so a chain of references ends at the
                ' last entity's items.
                Return Me.Items.EmptyIfNull
            Else
                Return ent?.ActualItems.EmptyIfNull
            End If
        End Get
    End Property

    Public Property Items As IEnumerable(Of IApiData) Implements IApiData.Items

    ''' <summary>
    ''' Every data under this one at any depth (its own Items, not a referenced entity's), each before its own items.
    ''' </summary>
    Public Function AllItems() As IEnumerable(Of ApiData) Implements IApiData.AllItems
        Return Me.Items.EmptyIfNull.Cast(Of ApiData).AllRecursive(Function(i) i.Items.EmptyIfNull.Cast(Of ApiData))
    End Function

    ''' <summary>
    ''' Only entities under this node's own Items are visited; entities reached only through
    ''' ReferencedEntity are not.
    ''' </summary>
    Public Iterator Function AllEntities() As IEnumerable(Of ApiData)
        For Each i In Me.AllItems
            Dim ai = CType(i, ApiData)
            If ai.IsEntity AndAlso ai.EntityName.NotIsNullOrEmpty Then Yield ai
        Next
    End Function


End Class
