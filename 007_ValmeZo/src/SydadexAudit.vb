Imports System.IO
Imports Sydadex.Sql

Public NotInheritable Class SydadexAudit

  Private Sub New()
    ' static class
  End Sub

  ''' <summary>
  '''   Envia un fichero de auditoria al servicio de log
  '''   Nunca da error, metodo utilizado por el programador que quiere forzar la grabacion en el log de sydadex
  ''' </summary>
  Public Shared Sub TryCommitSydadexAudit(file As FileInfo)
    ' The file is read before the guarded call, so errors while reading it are not swallowed.
    TryCommitSydadexAudit(file.ReadAllText)
  End Sub

  Public Shared Sub TryCommitSydadexAudit(file As LogYamlFile)
    TryCommitSydadexAudit(file.ToString)
  End Sub

  ''' <summary>
  ''' Every exception is caught, so a failed post never reaches the caller, and nothing is sent at
  ''' all while testing.
  ''' </summary>
  Private Shared Sub TryCommitSydadexAudit(file As String)
    Try
      If CurrentDomain.IsTesting Then Return

      Uris.LogAuditService.HttpPost(file, MimeType.Yaml, Nothing)

    Catch ex As Exception
      ' NADA a proposito el log no debe romper nada
    End Try
  End Sub

End Class
