''' <summary>
''' Plugin of a <see cref="Controls.TabsResult"/>: whether the shown results may be kept in the database cache.
''' </summary>
Public Class CacheManagerResultPluginViewModel
    Public Property UseDBCache As Boolean = True
End Class
