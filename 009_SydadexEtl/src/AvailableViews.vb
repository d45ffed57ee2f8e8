' Defines the fixed set of main views as singletons. Each one is identified by the name of its
' field and has a localized description. Views are found by Id, listed in a fixed order, and
' judged visible for each project. Two views are equal only when they are the same instance, so
' every comparison relies on these shared objects.
Imports ValmeZo
Imports ValmeZo.Language

Namespace Sydadex.Etl
Public Module AvailableViews
    Public ReadOnly SQLEditor As New AvailableView(Literals.SqlEditor, NameOf(SQLEditor))
    Public ReadOnly ProjectDiagram As New AvailableView(Literals.DataModel, NameOf(ProjectDiagram))
    Public ReadOnly Tables As New AvailableView(Literals.Tables, NameOf(Tables))
    Public ReadOnly Procedures As New AvailableView(Literals.Procedures, NameOf(Procedures))
    Public ReadOnly Others As New AvailableView(Literals.Others, NameOf(Others))
    Public ReadOnly Sources As New AvailableView(Literals.Sources, NameOf(Sources))
    Public ReadOnly Files As New AvailableView(Literals.Files, NameOf(Files))
    Public ReadOnly Jobs As New AvailableView(Literals.Jobs, NameOf(Jobs))

    Public Function FromId(id As String) As AvailableView
        ' Compares the id exactly with each view's Id in Enumerate order; an unknown or null id
        ' gives Nothing.
        Return Enumerate.FirstOrDefault(Function(av) av.Id = id)
    End Function

    Public Function Enumerate() As IEnumerable(Of AvailableView)
        ' A new array is built on each call; this order is the order in which views are listed.
        Return {SQLEditor, ProjectDiagram, Tables, Procedures, Others, Sources, Files, Jobs}
    End Function

    Public Class AvailableView
        Public ReadOnly Property Id As String
        Public ReadOnly Property Description As String
        ''' <summary>
        ''' The constructor is Friend, so views can only be made in this assembly; the Ids here come
        ''' from NameOf and equal the field names.
        ''' </summary>
        Friend Sub New(desc As String, id As String)
            _Description = desc
            _Id = id
        End Sub

        Friend Function IsVisible(project As Proyecto) As Boolean
            ' Select Case uses the overloaded = operator, which compares references. Views not
            ' listed here, such as Tables or Files, are always visible.
            Select Case Me
                Case AvailableViews.Procedures
                    Return project.IsProceduresViewVisible
                Case AvailableViews.Sources
                    Return project.IsSourceViewVisible
                Case AvailableViews.Others
                    Return project.IsOthersViewVisible
                Case AvailableViews.Jobs
                    Return project.IsJobViewVisible
                Case Else
                    Return True
            End Select
        End Function

        Public Shared Operator =(av1 As AvailableView, av2 As AvailableView) As Boolean
            ' Reference identity is enough because each view exists once; two Nothing values
            ' compare as equal.
            Return av1 Is av2
        End Operator

        Public Shared Operator <>(av1 As AvailableView, av2 As AvailableView) As Boolean
            Return Not av1 Is av2
        End Operator

    End Class
End Module
End Namespace
