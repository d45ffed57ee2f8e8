' Shows a dialog for editing one database row and writing the change back through the table's data
' source. Show runs the row query, sets the key columns on the resulting DataTable, takes its
' single row and builds the panel around it. The panel makes one DataRowFieldViewModel per column
' whose type matches a custom value editor. Each of these reads and writes the shared DataRow
' directly. GuardarCambios then calls MergeUpdate on that row's table.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Partial Public Class PanelEditTableRow
    Inherits PanelBase

    Public ReadOnly Property Fields As IEnumerable(Of DataRowFieldViewModel)
    Public ReadOnly Property LabelsWidth As Double
    Public ReadOnly Property Row As DataRow
    Private ReadOnly Table As TableInfo

    Private Sub New(dataRow As DataRow, table As TableInfo)
        MyBase.New(table.FullTableName)
        InitializeComponent()
        Me._Row = dataRow
        Me.Table = table
        ' Only columns whose non-nullable type inherits or implements a type in
        ' ValueEditor.CustomEditorsTypes get a field, so columns of other types are left out of
        ' the editor.
        Me._Fields = (From col In table.Columns Where ValueEditor.CustomEditorsTypes.Any(Function(type) col.NetType.NotNullableType().InheritsOrImplements(type))
                      Select New DataRowFieldViewModel(Me.Row, col)).ToList()
        ' At least one column must qualify, since Max over an empty sequence throws; the 5 adds
        ' padding after the widest label.
        Me._LabelsWidth = Fields.Max(Function(field) Me.GetTextWidth(field.ColumnDisplayName)) + 5

        ' With labels 100 wide the width is Max(400, 500) = 500. With 10 fields the height is
        ' Min(500, 370) = 370.
        Me.StartSize = New Size(Math.Max(Me.LabelsWidth * 4, 500), Math.Min(500, Fields.Count * 37))
        ' Resizing in height is only enabled once the fields fill the 500 cap, for example with 14
        ' fields (14 × 37 = 518 → 500).
        Me.IsHeightSizable = Me.StartSize.Height >= 500
        Me.DataContext = New Clon(Me)
        Me.AcceptIconVisible = True
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        Try
            Dim engineContext = Table.DataSource.ActualDatasource.EngineContext()
            Me.Row.Table.MergeUpdate(engineContext)
        Catch ex As Exception
            Box(ex)
            Return False
        End Try
        ' The base save runs only after MergeUpdate has succeeded; an exception is shown and False
        ' is returned instead.
        Return MyBase.GuardarCambios()
    End Function

    Public Shared Function Show(rowDescription As RowDescription, table As TableInfo) As Boolean
        Dim dt = table.DataSource.ExecuteQuery(rowDescription.SelectAllRenreVo())
        dt.SetTableName(table.Identifier)
        ' Key columns are looked up by name on the queried table, so PrimaryKeys must match the
        ' result's column names.
        dt.PrimaryKey = table.PrimaryKeys.Select(Function(pk) dt.GetColumnByName(pk)).ToArray()
        ' Single throws unless the query returns exactly one row.
        Dim dataRow = dt.DataRows().Single
        Dim viewModel As New PanelEditTableRow(dataRow, table)
        Return viewModel.ShowDialog()
    End Function

    Public Class DataRowFieldViewModel
        Inherits NotifyPropertyChanged


        Public Property Value As Object
            Get
                Return Me.Row(Me.ColumnInfo.ColumnName)
            End Get
            Set(value As Object)
                ' A cleared editor yields Nothing, which is stored as DBNull.Value to mark a
                ' database NULL.
                If value Is Nothing Then value = DBNull.Value
                Me.Row(Me.ColumnName) = value
            End Set
        End Property

        Private ReadOnly ColumnInfo As ColumnInfo
        Private ReadOnly Row As DataRow

        Public ReadOnly Property ColumnDisplayName As String
            Get
                Return Me.ColumnName.SepararPorMayuscula().SepararPorGuionesYEspacios()
            End Get
        End Property

        Public ReadOnly Property ColumnName As String
            Get
                Return Me.ColumnInfo.ColumnName
            End Get
        End Property

        Public ReadOnly Property ColumnType As Type
            Get
                Return Me.ColumnInfo.NetType
            End Get
        End Property

        ''' <summary>
        ''' Key columns are marked read-only, so the values identifying the row are not edited.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return Me.IsPrimaryKey
            End Get
        End Property

        Public ReadOnly Property IsPrimaryKey As Boolean
            Get
                Return ColumnInfo.IsPk
            End Get
        End Property

        Public Sub New(row As DataRow, columnInfo As ColumnInfo)
            Me.Row = row
            Me.ColumnInfo = columnInfo
        End Sub

    End Class
End Class
End Namespace
