Imports System.IO
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Holds the certificate of the update server that ships with the program, in the program's
''' folder. A server certificate that the system does not trust is accepted only when it is this
''' one.
''' </summary>
Public Class SecurityHandler
	Private mCertificate As X509Certificate2

	Public Sub New(ByVal uCertificateFile As String)
		Dim lDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
		Dim lFile As String = Path.Combine(lDirectory, uCertificateFile)
		If Not File.Exists(lFile) Then
			Throw New exceptions.CertificateNotFoundException(lDirectory)
		End If
		mCertificate = New X509Certificate2(lFile)
	End Sub

	Public Function isKnownCertificate(ByVal uCertificate As X509Certificate) As Boolean
		Return uCertificate IsNot Nothing AndAlso uCertificate.GetCertHashString() = mCertificate.GetCertHashString()
	End Function
End Class
