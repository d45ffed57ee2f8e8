<Name("crono$unicode_table")>
Public Class UnicodeTableCronoView
    : Implements ICronoView, MiscCronoView
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        ' Returns the embedded script unchanged. The context is ignored.
        Return EmbeddedResources.UnicodeTable
    End Function
End Class 'UnicodeTableCronoView
