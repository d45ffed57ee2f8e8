' Two ETL statement kinds build on EtlBaseStatement, each passing its EtlType, table and source.
Option Explicit On
Option Infer Off
Option Strict On


Friend Class CloneStm
  Inherits EtlBaseStatement

  Public Sub New(ByVal table As TableName, ByVal options As EtlOptionsClause, ByVal source As Source)

    MyBase.New(EtlType.Clone, table, options, source)

    ' Clone always turns MissingClause.Delete on, whatever the caller's options held.
    EtlOptions.MissingClause.Delete = True

  End Sub

End Class


Friend Class UpsertStm
  Inherits EtlBaseStatement

  Public Sub New(ByVal table As TableName, ByVal options As EtlOptionsClause, ByVal source As Source)

    ' Only the partition clause is passed on, so options must not be Nothing.
    MyBase.New(EtlType.Upsert, table, options.PartitionClause, source)

  End Sub

End Class
