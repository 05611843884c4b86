Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' What the start of the program rests on: its messages, the shipped server certificate.
''' </summary>
Public Class StartupTests

	<Fact>
	Public Sub ExceptionMessageCarriesTheDetailItWasGiven()
		' Only the title's presence is checked; the message text must contain the given detail
		' word for word.
		Dim lException As New dorsario.exceptions.UnknownException("Fehlerdetail 4711")
		Assert.NotEqual("", lException.MessageTitle)
		Assert.Contains("Fehlerdetail 4711", lException.MessageText)
	End Sub

	<Fact>
	Public Sub ServerCertificateIsAcceptedOnlyWhenItIsTheShippedOne()
		Dim lHandler As New dorsario.SecurityHandler("dorsario.der")
		Assert.True(lHandler.isKnownCertificate(New X509Certificate2(Path.Combine(ProgramDir, "dorsario.der"))))
		' Any system CA certificate from /etc/ssl/certs stands in for a certificate that is not
		' the shipped one; First fails the test if that folder holds no .pem file.
		Dim lOther As String = Directory.GetFiles("/etc/ssl/certs", "*.pem").First()
		Assert.False(lHandler.isKnownCertificate(New X509Certificate2(lOther)))
		' A file name with no certificate behind it must already fail in the constructor.
		Assert.Throws(Of dorsario.exceptions.CertificateNotFoundException)(Function() New dorsario.SecurityHandler("missing.der"))
	End Sub
End Class
