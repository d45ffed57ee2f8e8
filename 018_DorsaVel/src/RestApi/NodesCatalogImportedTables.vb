' Builds a tree of the catalog's imported tables and their columns for an expression editor. The
' root node lists tables ordered by TableAlias, each table node lists its columns, and
' double-clicking a table or column inserts its alias or the column's SQL into the
' PanelExpressionEditor. Column nodes show a key icon for primary or foreign keys plus an icon for
' their data type.
Imports ValmeZo.Language
Imports System.Windows
Imports System.Windows.Media

Namespace RestApi
Public Class NodesCatalogImportedTables

    Inherits Nodo

    Public Sub New(cat As Common.ICommonCatalog, panel As PanelExpressionEditor)
        Texto = Literals.ImportedTables
        Icono = Recursos.BitmapImage("/Resources/img/16x16/folder_closed.png")


        ' The ordering runs each time children are read, so tables added to the catalog appear in
        ' order.
        ObtenedorHijos = Function() cat.Tables.OrderBy(Function(t) t.TableAlias)
        ConstructorNodos = Function(t) New NodeCatalogImportedTable(t, panel)
    End Sub

End Class

Public Class NodeCatalogImportedTable
    Inherits Nodo

    Private ReadOnly Panel As PanelExpressionEditor
    Private ReadOnly Table As Sql.ITable

    Public Sub New(t As Sql.ITable, panel As PanelExpressionEditor)
        MostrarComoPadre = True
        Me.Panel = panel
        Me.Table = t

        Texto = t.AliasWithFullName
        Icono = Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
        ' Double-click inserts the alias, not the longer AliasWithFullName shown as text.
        ComandoDobleClick = New Comando(Sub() panel.InsertText(t.TableAlias))

        ObtenedorHijos = Function() t.TableColumns
        ConstructorNodos = Function(f) New NodeCatalogImportedField(f, panel)
    End Sub


End Class

Friend Class NodeCatalogImportedField

    Inherits Nodo

    Public ReadOnly Field As Common.ICommonTableColumn

    Public Sub New(column As Common.ICommonTableColumn, panel As PanelExpressionEditor)

        Me.Field = column
        Texto = column.Name
        TextoDrop = column.SQL
        ' With no panel, the column node gets no double-click action.
        If panel IsNot Nothing Then ComandoDobleClick = New Comando(Sub() panel.InsertText(Me.TextoDrop))

        Dim ImageColumn As ImageSource = Nothing
        ' Primary key is checked first, so a column that is both primary and foreign key shows the
        ' primary key icon.
        If Field.Table.PkColumns.Contains(Field.Name) Then
            ImageColumn = Recursos.BitmapImage("/Resources/img/16x16/key1.png")
        ElseIf CType(Field.Table, Common.ICommonTable).ForeignKeys.IsFK(Field.Name) Then
            ImageColumn = Recursos.BitmapImage("/Resources/img/16x16/key_db.png")
        End If

        Dim ImageType As ImageSource = Nothing
        If Field.DataType.NotIsNullOrEmpty Then
            ImageType = Field.DataType.ToDataType.Icon
        End If

        ' Either entry may be Nothing when the column is not a key or has no data type.
        Icons = {ImageColumn, ImageType}
    End Sub
End Class
End Namespace
