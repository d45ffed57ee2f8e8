''' <summary>
''' Marks an action whose backup behaviour can be switched on or off.
''' </summary>
Public Interface IBackableAction
  Property BackupEnabled As Boolean
End Interface
