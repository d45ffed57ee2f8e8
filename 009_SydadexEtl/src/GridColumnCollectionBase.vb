' Base class for grid column sets. The constructor adds a subclass's default columns, and after
' that any insert only merges layout values into the column with the same Id. Saved or
' user-supplied columns can therefore change defaults but can never add, duplicate or reorder
' columns.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports DorsaVel

Namespace Sydadex.Etl
Public MustInherit Class GridColumnCollectionBase
    Inherits ObservableCollection(Of GridColumnInfo)

    ''' <summary>
    ''' Shared by all subclasses; it loads the column templates from the TelviZo assembly's theme
    ''' resources.
    ''' </summary>
    Protected Shared ReadOnly Resources As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/ColumnGeneratorResources.xaml")}

    ''' <summary>
    ''' This stays False only while AddDefaultColumns runs, so only defaults are really inserted.
    ''' </summary>
    Private IsInicializated As Boolean = False

    Public Sub New()
        AddDefaultColumns()
        IsInicializated = True
    End Sub

    Public Sub New(items As IEnumerable(Of GridColumnInfo))
        Me.New
        ' Each item goes through Add and so through the merge in InsertItem, not a real insert.
        items.ToList.ForEach(Sub(item) Me.Add(item))
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GridColumnInfo)
        If IsInicializated Then
            ' An item with an unknown Id is dropped without notice. SingleOrDefault throws if two
            ' defaults share an Id.
            Dim toUpdate = Me.SingleOrDefault(Function(it) it.Id = item.Id)

            If toUpdate IsNot Nothing Then
                toUpdate.CopyValuesFrom(item)
            End If
        Else
            MyBase.InsertItem(index, item)
        End If
    End Sub

    Protected MustOverride Sub AddDefaultColumns()

End Class
End Namespace
