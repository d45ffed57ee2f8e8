' Renders the SELECT line of a query from the column list held by the base Clausula, with an
' optional modifier written after the keyword. SentenciaSelect appends ToString and uses
' NumColumns to decide whether a SELECT without FROM is collapsed to one line.
Imports System.Text

Friend Class ClausulaSelect
    Inherits Clausula

    Public Sub New()
    End Sub

    Public ReadOnly Property NumColumns As Integer
        Get
            Return lista.Count
        End Get
    End Property

    Public Sub New(items As IEnumerable(Of String))
        Me.New(String.Empty, items)
    End Sub

    Friend Property Modificador As String


    Public Sub New(modif As String, items As IEnumerable(Of String))
        MyBase.New(items)
        Modificador = modif
    End Sub


    Public Overrides Function ToString() As String
        Dim _sb As New StringBuilder
        ' In VB a Nothing modifier also compares equal to String.Empty, so it yields plain SELECT.
        Dim _escrSelect = If(Modificador = String.Empty, "SELECT", "SELECT " & Modificador)

        If lista.Count = 1 AndAlso lista.Single = "*" Then
            _sb.AppendLine(_escrSelect & " *")

        ElseIf lista.Count = 1 AndAlso lista.Single.Lineas.Count = 1 Then
            ' A lone column that is one line by Lineas stays on the SELECT line; for example,
            ' modifier DISTINCT and column a give SELECT DISTINCT a.
            _sb.AppendLine(_escrSelect & " " & lista.Single)
        Else
            _sb.AppendLine(_escrSelect)
            ' Otherwise each column goes on its own line under SELECT, joined by comma and line
            ' break and passed through Tabulado.
            _sb.AppendLine(String.Join("," & vbCrLf, lista).Tabulado)

        End If
        Return _sb.ToString
    End Function


End Class
