' Wraps a list of parameter definitions as an expression node. When the config targets SQL the
' node emits no text; otherwise it emits a PARAMETER_LIST ( ... ) block. Enumerating the node
' passes straight through to the wrapped list's items.
Imports System.Text

''' <summary>
''' Listas de definiciones de parámetros.
''' </summary>
Public Class ParameterList : Inherits bp
    Implements IEnumerable(Of ISqlVariable)

    Private ReadOnly ParameterIdentifierList As ParameterIdentifierList

    Friend Sub New(list As ParameterIdentifierList)
        Me.ParameterIdentifierList = list
    End Sub

    ''' <summary>
    ''' When the config targets SQL, Nothing is returned so the list adds no text; otherwise the
    ''' serialized block is returned.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return Serializar(ParameterIdentifierList.Items)
    End Function

    ''' <summary>
    ''' Joins each variable's ToString with a comma and line break, passes the joined text through
    ''' Tabulado, and puts it between a "PARAMETER_LIST (" line and a closing ")".
    ''' </summary>
    Public Shared Function Serializar(params As IEnumerable(Of ISqlVariable)) As String
        Dim data = New StringBuilder()
        data.AppendLine("PARAMETER_LIST (")
        data.AppendLine(String.Join("," & vbCrLf, params.Select(Function(p) p.ToString())).Tabulado)
        data.Append(")")
        Return data.ToString
    End Function


    Public Function GetEnumerator() As IEnumerator(Of ISqlVariable) Implements IEnumerable(Of ISqlVariable).GetEnumerator
        Return ParameterIdentifierList.Items.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' The node's value is the list itself, so callers can enumerate its variables.
    ''' </summary>
    Public Overrides Function Value() As Object
        Return Me
    End Function

    ''' <summary>
    ''' The list has no child expressions to visit.
    ''' </summary>
    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

End Class

Friend Class ParameterIdentifierList : Inherits ScriptNodeList(Of ParameterIdentifier)
    Public Sub New()
    End Sub
    Public Sub New(p As ParameterIdentifier)
        MyBase.New(p)
    End Sub
End Class
