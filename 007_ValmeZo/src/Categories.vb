''' <summary>
''' Text constants naming categories, mostly in Spanish. Because they are Const, each value is
''' compiled into the code that references it.
''' </summary>
Public Class Categories
    Public Const Programacion As String = "Programación"
    Public Const Amazon As String = "Amazon Web Services"
    Public Const Github As String = "GitHub"
    Public Const SqlServer As String = "Sql Server"

    Public Const ImportExport As String = "Importación y exportación"
    Public Const System As String = "Sistema"
    Public Const Utils As String = "Utilidades"
    Public Const Web As String = "Web"
    Public Const WebServices As String = "Web services"
    Public Const Deploy As String = "Deploy"
    Public Const Job As String = "Ejecución"
    Public Const Obsoleto As String = "Obsoleto"
End Class
