' Data source that refers to another connection only by DatasourceName, read from the assignment
' list key "DatasourceName" and serialized as one SDL line. It exposes no connection string and no
' name of its own.
Imports System.Config
Imports Crono.Resources
<SDL("NAMED CONNECTION", SerializationModes.InOneLine)> _
Public Class DatasourceNamed : Implements IDataSource


    Friend Sub New(ds As AssignmentList, config As Config)
        Me.New()
        Me.DatasourceName = ds.Item(Of System.String)("DatasourceName", config, Nothing)
    End Sub

    Public Sub New()

    End Sub


    Public Property DatasourceName As String

    ''' <summary>
    ''' Atención: devuelve siempre Nothing
    ''' </summary>
    <NoSerialize> Public ReadOnly Property ConnectionString As String
        Get
            Return Nothing
        End Get
    End Property


	<NoSerialize> Public Property Dialect As Nullable(Of SqlDialect) Implements IDataSource.Dialect

	''' <summary>
	''' Reads always return Nothing. Setting Nothing or an empty string is accepted and discarded,
	''' while any other value throws CronoException pointing to DatasourceName.
	''' </summary>
	Public Property Name As String Implements IDataSource.Name
		Get
			Return Nothing
		End Get
		Set
			If Value.IsNotNullOrEmpty Then Throw New CronoException("No se debe asignar nombre a al propio NamedDatasource. Utilice la propiedad DatasourceName.")
		End Set
	End Property

    Public Overrides Function ToString() As String
        Return Me.CronoSerialize
    End Function

End Class
