' Code-behind for a dialog showing a table's identifier, primary keys, referenced tables, columns
' and extended properties. It also lets the user set a description expression, stored as the
' table's DESCRIPTION_EXPRESSION extended property. The two extended-property queries are built in
' the constructor. The flags ExecuteExtendedPropertiesQuery and
' ExecuteColumnsExtendedPropertiesQuery turn on the first time the matching view is selected, and
' nothing here turns them off. GuardarCambios test-runs the expression as a SELECT before storing
' it, or drops the property when the expression is empty.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Grid
Imports System.Windows

Namespace Sydadex.Etl.View
Partial Public Class PanelTableProperties

    Private _SelectedView As PanelTablePropertiesViews = PanelTablePropertiesViews.General
    Public Property SelectedView As PanelTablePropertiesViews
        Get
            Return _SelectedView
        End Get
        Set(value As PanelTablePropertiesViews)
            _SelectedView = value
            ' Each flag is set once. Going from General to ExtendedProperties, back to General,
            ' then to ExtendedProperties again leaves ExecuteExtendedPropertiesQuery true from the
            ' first visit.
            If value = PanelTablePropertiesViews.ExtendedProperties AndAlso Not ExecuteExtendedPropertiesQuery Then
                ExecuteExtendedPropertiesQuery = True
            ElseIf value = PanelTablePropertiesViews.ColumnsExtendedProperties AndAlso Not ExecuteColumnsExtendedPropertiesQuery Then
                ExecuteColumnsExtendedPropertiesQuery = True
            End If
        End Set
    End Property

    Property ExecuteExtendedPropertiesQuery As Boolean
    Property ExecuteColumnsExtendedPropertiesQuery As Boolean

    ReadOnly Property Identifier As String
        Get
            Return Table.Identifier.FullName
        End Get
    End Property
    ReadOnly Property PrimaryKey As String
        Get
            Return Table.PrimaryKeys.JoinComma
        End Get
    End Property
    ReadOnly Property ForeignKeys As String
        Get
            ' Each foreign key contributes its referenced table name with no de-duplication. Two
            ' keys pointing at the same table list that name twice.
            Return Table.ForeignKeys.Select(Function(fk) fk.ReferencedTableIdentifier.FullName).JoinComma
        End Get
    End Property
    ReadOnly Property Columns As IEnumerable(Of ColumnInfo)
        Get
            Return Table.Columns
        End Get
    End Property
    Property DescriptionExpression As String
    ReadOnly Property ExtendedPropertiesQuery As String
    ReadOnly Property ColumnsExtendedPropertiesQuery As String
    ReadOnly Table As TableInfo
    ReadOnly Property DataSource As Sql.IDataSource
        Get
            Return Table.DataSource
        End Get
    End Property

    Private Sub New(table As TableInfo)
        MyBase.New(Literals.Properties)
        InitializeComponent()
        ' ForgetAll runs on the table before the queries and the stored expression are read from
        ' it.
        table.ForgetAll
        Me.Table = table
        _ExtendedPropertiesQuery = table.Identifier.SelectAllExtendedPropertiesOnTableSql
        _ColumnsExtendedPropertiesQuery = table.Identifier.SelectAllColumnsExtendedPropertiesOnTableSql
        ' Loads the saved expression text from the table's DESCRIPTION_EXPRESSION extended
        ' property.
        DescriptionExpression = DataSource.GetExtendedPropertyOnTable(Of String)(table.Identifier, "DESCRIPTION_EXPRESSION")
        StartSize = New Size(615, MinHeight)
        DataContext = New Clon(Me)
        AcceptIconVisible = False
        IsHeightSizable = True
    End Sub


    ReadOnly Property EditDescriptionExpressionCommand As New Comando(Sub() EditDescriptionExpression())
    ReadOnly Property ViewRowDescriptionsCommand As New Comando(Sub() ViewRowDescriptions())

    Private Sub EditDescriptionExpression()
        DescriptionExpression = Wpf.RestApi.PanelExpressionEditor.Show(DescriptionExpression, Nothing)
    End Sub
    Private Sub ViewRowDescriptions()
        Dim expression = DescriptionExpression?.ToExpression(Nothing)
        ' Descriptions are computed from the expression text currently in the panel, even before
        ' it is saved.
        PanelRowsDescriptions.Show(Table.GetRowDescriptions(DescriptionExpression), Table)
    End Sub
    Public Overrides Function GuardarCambios() As Boolean
        Try
            If DescriptionExpression.IsNotNullOrEmpty Then
                ' The expression is converted and tried as SELECT <RenreVo> FROM <table>. If that
                ' query throws, the Catch shows the error and returns False, so the extended
                ' property is never written.
                Dim executableExpression = DescriptionExpression.ToExpression(Nothing)
                Dim testquery = $"SELECT {executableExpression.RenreVo} FROM {Table.Identifier}"
                DataSource.ExecuteQuery(testquery)
                DataSource.SetExtendedPropertyOnTable(Table.Identifier, "DESCRIPTION_EXPRESSION", DescriptionExpression)
            Else
                ' A null or empty expression removes the stored property when it exists.
                DataSource.DropTableExtendedPropertyIfExists(Table.Identifier, "DESCRIPTION_EXPRESSION")
            End If
        Catch ex As Exception
            UserInteraction.Box(ex)
            Return False
        End Try
        Return MyBase.GuardarCambios
    End Function

    Shared Sub ShowDialog(table As TableInfo)
        ' The panel is opened through VentanaBase.MostrarVentana, not ShowDialog.
        VentanaBase.MostrarVentana(New PanelTableProperties(table))
    End Sub

    Private Sub OnColumnsGridAutogeneratingColumn(sender As Object, e As AutoGeneratingColumnEventArgs)
        e.Cancel = Not e.Column.FieldName.IsIn("ColumnName", "IsPk", "Position", "IsNullable", "FullSqlType")
    End Sub
    Private Sub OnExtendedPropertiesGridAutogeneratingColumn(sender As Object, e As AutoGeneratingColumnEventArgs)
        ' The allowed field names come from the SydadexViews enum members' ToString, so they
        ' follow those definitions.
        e.Cancel = Not e.Column.FieldName.IsIn(SydadexViews.table_extended_properties.ExtendedPropertyName.ToString, SydadexViews.table_extended_properties.ExtendedPropertyValue.ToString)
    End Sub
    Private Sub OnColumnsExtendedPropertiesGridAutogeneratingColumn(sender As Object, e As AutoGeneratingColumnEventArgs)
        ' The column-level grid keeps one more field than the table-level one: the column name.
        e.Cancel = Not e.Column.FieldName.IsIn(SydadexViews.column_extended_properties.ExtendedPropertyName.ToString, SydadexViews.column_extended_properties.ExtendedPropertyValue.ToString, SydadexViews.column_extended_properties.ColumnName.ToString)
    End Sub

End Class
End Namespace
