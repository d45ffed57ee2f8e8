' Signs XML documents with an enveloped RSA XML-DSig signature and verifies such signatures. Keys
' are given as XElements in the RSA XML key format.
Imports ValmeZo

Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Xsl
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeXDocument

    ''' <summary>
    ''' Devuelve un Xml Firmado a partir de un Xml y la clave privada
    ''' </summary>
    ''' <param name="xdoc">Xml Original a firmar</param>
    ''' <param name="clavePrivada">Clave Privada a utilizar para firmar el Xml</param>
    ''' <returns>XmlDocument firmado</returns>
    <Extension()> _
    Public Function SignXML(xdoc As XDocument, clavePrivada As XElement) As XmlDocument

        ' The key XML must include the private parameters, or ComputeSignature cannot sign.
        Dim rsakey = New RSACryptoServiceProvider()

        rsakey.FromXmlString(clavePrivada.ToString)

        Return SignXML(xdoc.ToXmlDocument, rsakey)

    End Function

    Private Function SignXML(xmldoc As XmlDocument, ClavePrivada As System.Security.Cryptography.RSACryptoServiceProvider) As XmlDocument

        Dim signedXml = New SignedXml(xmldoc)

        ' SignedInfo is canonicalized with inclusive C14N without comments.
        signedXml.SignedInfo.CanonicalizationMethod = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315"

        ' An empty URI references the whole document. The enveloped transform leaves the Signature
        ' element out of the digest, so appending it afterwards keeps the digest valid.
        Dim reference = New Reference(String.Empty)

        reference.AddTransform(New XmlDsigEnvelopedSignatureTransform(False))

        signedXml.AddReference(reference)

        signedXml.SigningKey = ClavePrivada

        signedXml.ComputeSignature()

        Dim xmlDigitalSignature = signedXml.GetXml()

        ' The Signature element becomes the root's last child, and the same XmlDocument instance
        ' is returned.
        xmldoc.DocumentElement.AppendChild(xmlDigitalSignature)

        Return xmldoc

    End Function

    <Extension()>
    Public Function IsSigned(ByVal xmldoc As System.Xml.XmlDocument, ByVal clavePublica As XElement) As Boolean

        Dim RsaKey = New RSACryptoServiceProvider()

        RsaKey.FromXmlString(clavePublica.ToString)

        Dim signedXml = New SignedXml(xmldoc)

        ' Only the first Signature element in the dsig namespace is verified. A document with none
        ' returns False instead of throwing.
        Dim signNodes = xmldoc.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#")

        If (signNodes IsNot Nothing) AndAlso (signNodes.Item(0) IsNot Nothing) Then

            signedXml.LoadXml(CType(signNodes.Item(0), XmlElement))

            Return signedXml.CheckSignature(RsaKey)

        Else

            Return False

        End If

    End Function

End Module
