''' <summary>
''' What the release pipeline (DralaZa ReleaseProjectAction) reads of the company configuration besides
''' the members of CompanyDeployConfiguration.vb (joined from DralaZa's older copy of the class; its
''' AmazonBucket() is DralaZa's extension ExtensionesDeAws.AmazonBucket).
''' </summary>
Partial Public Class CompanyDeployConfiguration
    ''' <summary>Name of the certificate the release signs its files with.</summary>
    Public Property CertificateName As String
    Public Property ReleaseNames As IEnumerable(Of String)
End Class
