' A modal dialog for editing one ApiSearchParameter alongside its sibling parameters. The
' constructor copies the sibling list, then builds AllowedOperators with one item per OperatorType
' value, labelled with its Description, before binding the parameter. GuardarCambios requires a
' Name and a ColumnName. It also rejects a name already used by another parameter in that list,
' ignoring case.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class PanelApiSearchParameter
    <ModelProperty>
    Public Property Name As String
    <ModelProperty>
    Public Property ColumnName As String
    <ModelProperty>
    Public Property DataType As ScalarDataType
    <ModelProperty>
    Public Property DefaultOperator As OperatorType
    Public ReadOnly Property AllowedOperators As IEnumerable(Of EnumItem(Of OperatorType))

    Private ReadOnly Parameter As ApiSearchParameter
    Private ReadOnly AllParameters As List(Of ApiSearchParameter)

    Public Overrides Function GuardarCambios() As Boolean
        If Name.IsNullOrEmpty Then
            BoxWarning(Literals.YouMustSpecifyAValidNameForThisVariable)
            Return False
        End If

        If ColumnName.IsNullOrEmpty Then
            BoxWarning(String.Format(Literals.YouMustSpecifyTheParameter, Literals.ColumnName.EntrecomillaSimple))
            Return False
        End If

        ' The reference check leaves out the parameter being edited, so keeping its own name
        ' passes. ToUpper makes "Price" and "PRICE" count as the same name.
        Dim equalParameter = AllParameters.Where(Function(v) v IsNot Parameter And v.Name.ToUpper = Name.ToUpper).FirstOrDefault

        If equalParameter IsNot Nothing Then
            BoxWarning(Literals.AParameterWithTheSameNameAlreadyExists)
            Return False
        End If

        Return MyBase.GuardarCambios
    End Function

    Private Sub New(parameter As ApiSearchParameter, allParameters As IEnumerable(Of ApiSearchParameter))
        MyBase.New(Literals.Parameter)
        Me.Parameter = parameter
        ' ToList reads the incoming sequence once, here, into a list that the duplicate check
        ' later searches.
        Me.AllParameters = allParameters.ToList
        Me.InitializeComponent()
        AllowedOperators = System.Enum.GetValues(GetType(OperatorType)).Cast(Of OperatorType).Select(Function(op) New EnumItem(Of OperatorType)(op, op.Description)).ToList
        MyBase.StartSize = New Size(400, 350)
        MyBase.IsHeightSizable = False
        MyBase.AcceptIconVisible = False
        EstablecerViewModel(parameter,False)
    End Sub

    Public Overloads Shared Function ShowDialog(parameter As ApiSearchParameter, allParameters As IEnumerable(Of ApiSearchParameter)) As Boolean
        Return New PanelApiSearchParameter(parameter, allParameters).ShowDialog
    End Function
End Class
End Namespace
