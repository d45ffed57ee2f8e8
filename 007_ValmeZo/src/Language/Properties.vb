Imports System
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace Language
''' <summary>
''' Clase recortada para Archivos de Recursos DataTable
''' </summary>
''' <remarks>No borrar lo que hay aquí porque os mosquean luego la clase Literals</remarks>
Partial Public Class Properties

    ''' <summary>
    ''' Filled on the first ResourceManager read and reused after that.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Stays Nothing until Culture is set.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

End Class
End Namespace
