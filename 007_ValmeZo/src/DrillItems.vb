Imports RenreVo.QueryElements
Imports Sydadex.Sql

''' <summary>
''' Interfaz para elementos que pueden ser usados como Items de exploración en un objeto DataPanel
''' </summary>
Public Interface IDrillItem
    Inherits IContainer(Of IDrillItem)
    ReadOnly Property Guid As String
    ''' <summary>
    ''' Para los objetos DrillItem de DrillItemTypes Indicadores, la etiqueta del item de drill. Para el resto, es el conjunto de dimensiones desplegables de cada DrillItem. [Si es Nothing, el DrillItem, será mostrado siempre, aunque tenga sub-elementos]
    ''' </summary>
    ReadOnly Property Name As String

    ''' <summary>
    ''' Tipo de Item. Diferentes desplegables pueden tener como elementos indicadores o dimensiones(serían los dos tipos que puede adoptar DrillItemTypes).
    ''' </summary>
    ReadOnly Property Type As Common.DrillItemTypes

    ''' <summary>
    ''' Consulta utilizada para discriminar los valores de los elementos que usan este Despliegable.
    ''' </summary>
    ReadOnly Property Data As IQuery

    ''' <summary>
    ''' Subelementos de Drilling. Se puede bajar de nivel si tenemos Items
    ''' </summary>
    Overloads ReadOnly Property Items As IEnumerable(Of IDrillItem)

End Interface

''' <summary>
''' Elemento que puede ser de exploración (ComboBox si es Dimensiones o RadioButtons si es Indicadores) en los DataPanel
''' </summary>
Public Class DrillItem
    Implements IDrillItem

    Sub New()
        ' Each new item gets its own identifier here; Guid stays settable, so it can be replaced
        ' afterwards.
        Me.Guid = Maths.CreateGuid(6)
    End Sub

    ''' <summary>
    ''' Nombre "efectivo" para el Item. Si no hay nombre asignado, devuelve "Indicadores" o las dimensiones en cuestión
    ''' </summary>
    Public ReadOnly Property ActualName As String
        Get
            ' An assigned name always wins; only when it is empty is a name built from the query
            ' columns.
            If Not Name.IsNullOrEmpty Then Return Name
            If Me.Type = DrillItemTypes.Indicators Then
                ' Indicator items list their measure aliases joined with commas, for example
                ' "Sales, Margin". With no Data or no measures, the Indicators literal is used.
                Return (Data?.Columns).EmptyIfNull.Where(Function(col) col.IsMeasure).Select(Function(col) col.Alias).JoinComma.IfIsNullOrEmpty(Language.Literals.Indicators)
            Else
                Dim dims = (Data?.Columns).EmptyIfNull.Where(Function(col) Not col.IsMeasure).Select(Function(col) col.Alias).JoinComma.IfIsNullOrEmpty(Language.Literals.Dimensions)
                ' Predicates are appended in brackets only when there are some, for example
                ' "Region, Year (…)".
                If Data Is Nothing OrElse Data.Predicates.IsNullOrEmpty Then
                    Return dims
                Else
                    Return $"{dims} ({Query.Predicates.ToShortReadableString(True)})"
                End If
            End If
        End Get
    End Property

    Public Property Name As String Implements IDrillItem.Name
    Public Property Type As Common.DrillItemTypes Implements IDrillItem.Type
    Public Property Data As IQuery Implements IDrillItem.Data
    Public Property Items As IEnumerable(Of IDrillItem) Implements IContainer(Of IDrillItem).Items, IDrillItem.Items

    ''' <summary>
    ''' Data is returned as the concrete Query type, so it must be a Query instance or Nothing.
    ''' </summary>
    Public ReadOnly Property Query As Query
        Get
            Return Data
        End Get
    End Property

    Public Property Guid As String Implements IDrillItem.Guid

    Public Function IsBeingUsedBy(panel As DataPanel) As Boolean
        Select Case Type
            Case DrillItemTypes.Indicators
                ' Aliases are compared as one comma-joined string, so order counts: "A, B" does
                ' not match "B, A".
                Dim indic = Me.Query.Columns.Indicadores.Select(Function(col) col.Alias).JoinComma
                Dim otro = panel.Consulta.Columns.Indicadores.Select(Function(col) col.Alias).JoinComma
                Return indic = otro
            Case DrillItemTypes.Dimensions
                ' A dimension item is only considered in use when the panel's current drill item
                ' is among its AllItems.
                If Not Me.AllItems.Contains(panel.CurrentDrillItem) Then Return False
                ' Predicates are compared by their text without guids, so differing identifiers
                ' don't prevent a match. The panel may have extra predicates; every predicate of
                ' this item just has to be present.
                Dim predicados1 = panel.Consulta.Predicates.Predicados.Select(Function(p) p.RenreVoWithoutGuids).ToList
                Dim dims = Me.Query.Columns.Dimensiones.Select(Function(col) col.Alias).JoinComma
                Dim otro = panel.Consulta.Columns.Dimensiones.Select(Function(col) col.Alias).JoinComma
                Return dims = otro AndAlso Me.Query.Predicates.Predicados.All(Function(p) predicados1.Contains(p.RenreVoWithoutGuids))
            Case Else
                ' Any other item type is rejected with an exception.
                Throw New System.NotImplementedException
        End Select
    End Function
End Class
