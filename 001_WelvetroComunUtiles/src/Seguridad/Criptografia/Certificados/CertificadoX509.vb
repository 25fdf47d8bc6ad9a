' Subclasses X509Certificate, adding nothing; its constructor creates an empty certificate.
Imports System.Security.Cryptography.X509Certificates

Namespace Seguridad.Criptografia.Certificados

    Public Class CertificadoX509
        Inherits X509Certificate

        Public Sub New()
        End Sub

    End Class

End Namespace
