' Renders a view definition as the name followed by AS, then the inner query. Under IsSql the name
' comes from NombreConEsquema, which leaves out the database part when FullName has one; other
' dialects keep the full name. The name helpers split FullName on dots while keeping bracketed
' parts whole.
Imports System.Text

Friend Class View
	Inherits ScriptNode
	Sub New(nombre As ViewName, sql As ScriptNode)
		Me.ViewName = nombre
		Me.SqlContent = sql
	End Sub
	Friend ReadOnly ViewName As ViewName
	ReadOnly SqlContent As ScriptNode

	Friend Overrides Function Code(config As Config) As SqlString
		Dim w = New StringBuilder
		If config.IsSql Then
			w.AppendLine($"{NombreConEsquema()} AS")
		Else
			w.AppendLine($"{NombreCompleto()} AS")
		End If

		Dim selectStm As String = ""
		selectStm = SqlContent.Code(config).SQL
		' Strips surrounding whitespace and leading semicolons so the query body follows AS
		' directly.
		selectStm = selectStm.TrimStartWhitespaces.TrimEndWhitespaces.TrimStart(";"c)

		w.AppendLine(selectStm)
		Return w.ToString
	End Function

	Function Name() As String
		Return Me.ViewName.Name
	End Function
	Function NombreCompleto() As String
		Return Me.ViewName.FullName
	End Function
	Function HasScheme() As Boolean
		Return Not ExtensionesDeString.IsNullOrEmpty(Me.ViewName.Schema)
	End Function
	Function Esquema() As String
		If HasScheme() Then
			Return ViewName.Schema
		Else
			Return String.Empty
		End If
	End Function

	Function TieneDatabase() As Boolean
		Return Me.Database <> String.Empty
	End Function
	Function Database() As String
		Dim parts = NombreCompleto().DividePorPuntosConsiderandoCorchetes
		' With three or more parts, the third from the end is the database; for example, db.dbo.v
		' gives db.
		If parts.Count > 2 Then
			Return parts.Reverse.ElementAt(2)
		Else
			Return String.Empty
		End If
	End Function
	Function NombreConEsquema() As String
		If Not TieneDatabase() Then Return NombreCompleto()
		Return $"{Esquema()}.{Name().EncorchetaSiToca}"
	End Function
End Class
