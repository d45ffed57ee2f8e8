<Name("crono$unicode_table")>
Public Class UnicodeTableCronoView
    : Implements ICronoView, MiscCronoView

    ''' <summary>
    ''' No column list is kept for this view.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        ' Returns the embedded script unchanged. The context is ignored.
        Return EmbeddedResources.UnicodeTable
    End Function
End Class 'UnicodeTableCronoView
