' Defines a predicate collection and a multi-predicate that joins predicates with And or Or into
' one Sydadex filter string. MultiPredicate creates its own Predicados collection in its
' constructor and forwards the collection's update event to NotifySomePropertiesMightHaveChanges.
' Anything added to the collection is turned into a Predicate. Rendering uses only enabled
' predicates, and can be narrowed further to those a given Query accepts, while the readable
' strings include every predicate. FilterColumn and FilterColumnInSheet build a predicate text
' from a column, a value and an operator, then parse it against Catalog.
Imports System.Collections.Generic
Imports System.Linq
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class Predicados
    Inherits PredicateCollection

    Public Sub New(x As SydadexExpression)
        MyBase.New(x)
    End Sub

    ''' <summary>
    ''' Existing predicates pass through unchanged, predicate expressions are wrapped, and
    ''' business-item expressions marked as filters are wrapped through their common business item.
    ''' Any other object gives Nothing.
    ''' </summary>
    Protected Overrides Function TryNewPredicateFrom(obj As Object) As PredicateBase
        If TypeOf obj Is PredicateBase Then
            Return obj
        ElseIf TypeOf obj Is IExpression Then
            Dim exp As IExpression = DirectCast(obj, IExpression)
            If exp.IsPredicate Then
                Return Predicate.CreatePredicate(obj)
            ElseIf exp.IsBusinessItem AndAlso exp.BusinessItem.EsFiltro Then
                Return New Predicate(exp.BusinessItem.Cast(Of ICommonBusinessItem)())
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Both overloads turn their argument into a Predicate before handing it to the base
    ''' collection.
    ''' </summary>
    Public Overrides Sub AddPredicate(objf As ObjetoFiltrado)
        MyBase.AddPredicate(Predicate.CreatePredicate(objf))
    End Sub

    Public Overrides Sub AddPredicate(o As ICommonBusinessItem)
        MyBase.AddPredicate(Predicate.CreatePredicate(o))
    End Sub


End Class

<SerializationPriority(SerializationPriorities.LowerTheBetter)>
Public Class MultiPredicate
    Inherits MultiPredicateBase

    ''' <summary>
    ''' A multi-predicate expression becomes a MultiPredicate directly, and a single predicate
    ''' expression becomes the only member of a new And group. Any other expression throws.
    ''' </summary>
    Public Shared Function CreateFromExpression(exp As IExpression) As MultiPredicate
        If exp.IsMultiPredicate Then
            Return New MultiPredicate(exp)
        ElseIf exp.IsPredicate Then
            Dim mainPred As New MultiPredicate
            mainPred.Predicados.AddPredicate(Predicate.CreatePredicate(exp))
            Return mainPred
        Else
            Throw New NotImplementedException
        End If
    End Function

    Public Sub New()
        MyBase.New()

        ' Passes this instance as the collection's expression argument. Every other constructor
        ' chains here, so the collection, the And default and the event handler are always in
        ' place.
        _Predicados = New Predicados(Me)
        UnionType = TiposUnionFiltros.And
        AddHandler Predicados.SolicitudActualizarEvent, AddressOf NotifySomePropertiesMightHaveChanges
    End Sub

    Public Sub New(predicates As IEnumerable(Of IQueryPredicateBase))
        Me.New()
        Me.SubPredicates = predicates
    End Sub

    Public Sub New(c As ICronoConsulta)
        ' When c is Nothing, the null-conditional operator passes Nothing on as the predicate
        ' sequence.
        Me.New(c?.Predicates)
    End Sub

    Public Sub New(m As IExpression)
        Me.New

        ' A null expression leaves the empty And group set up by the parameterless constructor.
        If m Is Nothing Then Exit Sub

        ' Any expression not marked as an Or multi-predicate is treated as And.
        Me.UnionType = If(m.IsMultiPredicateOr, TiposUnionFiltros.Or, TiposUnionFiltros.And)

        For Each p In m.PredicateList
            Predicados.AddPredicate(Predicate.CreatePredicate(p))
        Next
    End Sub

    Readonly Property Predicados As Predicados
        Get
            ' The cast holds because the parameterless constructor stores a Predicados instance in
            ' the base field.
            Return DirectCast(MyBase.Predicados, Predicados)
        End Get
    End Property

    Public Overrides Function RenreVo() As String
        ' Only enabled predicates are joined, using the union type's own concatenation.
        Return UnionType.ConcatFilters(EnabledPredicates)
    End Function

    Public Shadows Function RenreVoThatAppliesTo(consultaFiltrada As Query) As String
        If consultaFiltrada Is Nothing Then Throw New NullReferenceException(Literals.NullQueryParameterExceptionMessage)
        Return UnionType.ConcatFilters(PredicatesCompatiblesWith(consultaFiltrada))
    End Function

    Public Shadows Iterator Function PredicatesCompatiblesWith(consultaFiltrada As Query) As IEnumerable(Of PredicateBase)
        For Each p As PredicateBase In EnabledPredicates()
            ' The query decides compatibility, and predicates it rejects are left out of the text.
            If consultaFiltrada.EsCompatibleCon(p) Then
                Yield p
            End If
        Next
    End Function

    Shadows Iterator Function EnabledPredicates() As IEnumerable(Of PredicateBase)
        For Each p As PredicateBase In Predicados.Where(Function(pr) pr.IsEnabled)
            Yield p
        Next
    End Function

    ''' <summary>
    ''' Unlike RenreVo, the readable text also lists disabled predicates.
    ''' </summary>
    Public Overrides Function ToReadableString(Optional localized As Boolean = True) As String
        Dim predicadosLegibles As List(Of String) = Predicados.Select(Function(pred) $"{pred.ToReadableString(localized)}").ToList

        Return AddInvertedIconIfNeeded(JoinReadableStrings(predicadosLegibles))
    End Function

    Public Overrides Function ToShortReadableString(Optional localized As Boolean = True) As String
        Dim predicadosLegibles As List(Of String) = Predicados.Select(Function(pred) $"{pred.ToShortReadableString(localized)}").ToList

        Return AddInvertedIconIfNeeded(JoinReadableStrings(predicadosLegibles))
    End Function

    Public Overrides Function ShortStringForColumnName(localized As Boolean) As String
        Dim predicadosLegibles As List(Of String)

        predicadosLegibles = Predicados.Select(Function(pred) $"{pred.ShortStringForColumnName(localized)}").ToList

        Return AddInvertedIconIfNeeded(JoinReadableStrings(predicadosLegibles))
    End Function

    Private Function JoinReadableStrings(predicadosLegibles As IEnumerable(Of String)) As String

        ' Parentheses are added only when there are two or more parts. For example, parts a and b
        ' under Or become "(a)", the Or literal with a space on each side, then "(b)", while a
        ' single part a stays "a".
        If predicadosLegibles.Count() > 1 Then
            predicadosLegibles = predicadosLegibles.Select(Function(p) $"({p})").ToList
        End If

        Dim operador As String = If(UnionType = TiposUnionFiltros.And, Literals.AndLowerCase, Literals.OrLowerCase)
        Return String.Join($" {operador} ", predicadosLegibles)
    End Function

    ''' <summary>
    ''' Filtra una columna con un valor y respetando el Tipo de Operador definido
    ''' </summary>

    Private Function CreateFilterColumn(col As QueryColumn, value As Object, op As OperatorType) As PredicateBase

        ' A DBNull value turns Igual into EsNull and Distinto into EsNotNull. Other operators keep
        ' the DBNull value as it is.
        If value Is DBNull.Value Then
            If op = OperatorType.Igual Then
                op = OperatorType.EsNull
            ElseIf op = OperatorType.Distinto Then
                op = OperatorType.EsNotNull
            End If
        End If

        ' Fills the operator's pattern with the column expression rendered with GUIDs and the
        ' value in SQL form, then parses the resulting text against Catalog into a predicate.
        Dim cronoS As String = op.ApplyPatternTo({col.SydadexExpression.RenreVoWithGuids, ExtensionesGenerales.ObjectToSqlFormat(value)})
        Return Predicate.CreatePredicate(cronoS.ToExpression(Catalog))
    End Function

    Public Shadows Sub FilterColumn(col As QueryColumn, value As Object, op As OperatorType)
        Predicados.Add(CreateFilterColumn(col, value, op))
    End Sub

    Public Shadows Sub FilterColumnInSheet(col As QueryColumn, value As Object, op As OperatorType, sheetGuid As String)
        Dim newPredicate As PredicateBase = CreateFilterColumn(col, value, op)
        ' Limits the new predicate to the one sheet whose GUID is given.
        newPredicate.SheetsFiltered = {sheetGuid}
        Predicados.Add(newPredicate)
    End Sub

End Class
