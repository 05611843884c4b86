' Stands in for the vendor's SOAP server: the HTTP and SOAP 1.1 side of the endpoint that the
' program's DorsarioAdapterService client calls (document/literal, wrapped parameters).
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports dorsario

''' <summary>
''' Usage: DorsarioServerStub.exe PORT DATAFOLDER. Listens on http://127.0.0.1:PORT/ and answers
''' every path there, since the client's URL is the configured server address plus "/" and an
''' adapter name. Requests are answered one at a time until the process is ended.
''' </summary>
Module Program
	Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
	Private Const ServiceNamespace As String = "http://service.dorsario.example/"
	Private ReadOnly Operations As String() = {"getVehicleData", "activateApplication", "updateDorsarioData", "downloadDorsarioData"}

	''' <summary>
	''' One serializer per wrapped element name: a serializer built with an XmlRootAttribute is
	''' not cached by the framework.
	''' </summary>
	Private ReadOnly mSerializers As New Dictionary(Of String, XmlSerializer)

	Function Main(ByVal uArgs As String()) As Integer
		Dim lPort As Integer
		If uArgs.Length <> 2 OrElse Not Integer.TryParse(uArgs(0), lPort) OrElse Not Directory.Exists(uArgs(1)) Then
			Console.Error.WriteLine("usage: DorsarioServerStub.exe PORT DATAFOLDER")
			Return 2
		End If

		Dim lService As New DorsarioService(uArgs(1))
		Dim lListener As New HttpListener
		lListener.Prefixes.Add("http://127.0.0.1:" & lPort & "/")
		lListener.Start()
		Console.WriteLine("listening on http://127.0.0.1:{0}/, data folder {1}", lPort, Path.GetFullPath(uArgs(1)))
		Do
			Dim lContext As HttpListenerContext = lListener.GetContext()
			Try
				answer(lContext, lService)
			Catch ex As Exception
				Console.Error.WriteLine(ex)
			End Try
		Loop
	End Function

	''' <summary>
	''' Reads the envelope, runs the operation named by the body's element and writes its wrapped
	''' response. What cannot be read as one of the four operations is answered with a
	''' soap:Client fault, a failure of the operation itself with a soap:Server fault.
	''' </summary>
	Private Sub answer(ByVal uContext As HttpListenerContext, ByVal uService As DorsarioService)
		Dim lBody As Byte()
		Try
			Dim lOperation As String = Nothing
			Dim lRequest As XmlElement = readRequest(uContext.Request, lOperation)
			Console.WriteLine("{0} {1} {2}", Date.Now.ToString("HH:mm:ss"), uContext.Request.Url.AbsolutePath, lOperation)
			Dim lResponse As Object
			Try
				lResponse = invoke(lOperation, lRequest, uService)
			Catch ex As SoapClientFault
				Throw
			Catch ex As Exception
				Console.Error.WriteLine(ex)
				lBody = faultEnvelope("soap:Server", ex.Message)
				send(uContext.Response, 500, lBody)
				Return
			End Try
			lBody = responseEnvelope(lOperation, lResponse)
			send(uContext.Response, 200, lBody)
		Catch ex As SoapClientFault
			Console.WriteLine("{0} {1} fault: {2}", Date.Now.ToString("HH:mm:ss"), uContext.Request.Url.AbsolutePath, ex.Message)
			lBody = faultEnvelope("soap:Client", ex.Message)
			send(uContext.Response, 500, lBody)
		End Try
	End Sub

	''' <summary>
	''' Returns the single child of the operation element, e.g. getVehicleDataRequest inside
	''' getVehicleData, and gives the operation's name.
	''' </summary>
	Private Function readRequest(ByVal uRequest As HttpListenerRequest, ByRef uOperation As String) As XmlElement
		If uRequest.HttpMethod <> "POST" Then Throw New SoapClientFault("Only SOAP requests by POST are answered.")

		Dim lDocument As New XmlDocument
		Try
			lDocument.Load(uRequest.InputStream)
		Catch ex As XmlException
			Throw New SoapClientFault("The request is not XML: " & ex.Message)
		End Try

		Dim lEnvelope As XmlElement = lDocument.DocumentElement
		If lEnvelope.LocalName <> "Envelope" OrElse lEnvelope.NamespaceURI <> SoapNamespace Then
			Throw New SoapClientFault("The request is not a SOAP 1.1 envelope.")
		End If
		Dim lSoapBody As XmlElement = childElements(lEnvelope).FirstOrDefault(Function(e) e.LocalName = "Body" AndAlso e.NamespaceURI = SoapNamespace)
		Dim lOperationElement As XmlElement = If(lSoapBody Is Nothing, Nothing, childElements(lSoapBody).FirstOrDefault())
		If lOperationElement Is Nothing Then Throw New SoapClientFault("The SOAP body is empty.")
		If lOperationElement.NamespaceURI <> ServiceNamespace OrElse Not Operations.Contains(lOperationElement.LocalName) Then
			Throw New SoapClientFault("Unknown operation {" & lOperationElement.NamespaceURI & "}" & lOperationElement.LocalName & ".")
		End If

		uOperation = lOperationElement.LocalName
		Dim lName As String = uOperation & "Request"
		Dim lRequest As XmlElement = childElements(lOperationElement).FirstOrDefault()
		If lRequest Is Nothing OrElse lRequest.LocalName <> lName OrElse lRequest.NamespaceURI <> "" Then
			Throw New SoapClientFault(uOperation & " expects one element " & lName & " (no namespace).")
		End If
		Return lRequest
	End Function

	Private Function childElements(ByVal uParent As XmlElement) As IEnumerable(Of XmlElement)
		Return uParent.ChildNodes.OfType(Of XmlElement)()
	End Function

	Private Function invoke(ByVal uOperation As String, ByVal uRequest As XmlElement, ByVal uService As DorsarioService) As Object
		Select Case uOperation
			Case "getVehicleData"
				Return uService.getVehicleData(read(Of getVehicleDataRequestType)(uRequest))
			Case "activateApplication"
				Return uService.activateApplication(read(Of activateApplicationRequestType)(uRequest))
			Case "updateDorsarioData"
				Return uService.updateDorsarioData(read(Of updateDorsarioDataRequestType)(uRequest))
			Case "downloadDorsarioData"
				Return uService.downloadDorsarioData(read(Of downloadDorsarioDataRequestType)(uRequest))
			Case Else
				Throw New ArgumentException("No handler for operation " & uOperation & ".")
		End Select
	End Function

	Private Function read(Of T)(ByVal uElement As XmlElement) As T
		Try
			Using lReader As New XmlNodeReader(uElement)
				Return CType(serializer(uElement.LocalName, GetType(T)).Deserialize(lReader), T)
			End Using
		Catch ex As InvalidOperationException
			Throw New SoapClientFault("Cannot read " & uElement.LocalName & ": " & ex.GetBaseException().Message)
		End Try
	End Function

	''' <summary>
	''' The serializer for a wrapped part: an element of the given name in no namespace, as the
	''' client's Form:=Unqualified parameters and return values are.
	''' </summary>
	Private Function serializer(ByVal uElementName As String, ByVal uType As Type) As XmlSerializer
		Dim lKey As String = uElementName & "|" & uType.FullName
		If Not mSerializers.ContainsKey(lKey) Then
			mSerializers(lKey) = New XmlSerializer(uType, New XmlRootAttribute(uElementName) With {.Namespace = ""})
		End If
		Return mSerializers(lKey)
	End Function

	''' <summary>
	''' soap:Envelope / soap:Body / {service}OPResponse / OPResponse (no namespace), the shape the
	''' client's wrapped return value is read from.
	''' </summary>
	Private Function responseEnvelope(ByVal uOperation As String, ByVal uResponse As Object) As Byte()
		Return envelope(Sub(w)
							w.WriteStartElement(uOperation & "Response", ServiceNamespace)
							serializer(uOperation & "Response", uResponse.GetType()).Serialize(w, uResponse)
							w.WriteEndElement()
						End Sub)
	End Function

	Private Function faultEnvelope(ByVal uFaultCode As String, ByVal uFaultString As String) As Byte()
		Return envelope(Sub(w)
							w.WriteStartElement("soap", "Fault", SoapNamespace)
							w.WriteElementString("faultcode", uFaultCode)
							w.WriteElementString("faultstring", uFaultString)
							w.WriteEndElement()
						End Sub)
	End Function

	Private Function envelope(ByVal uWriteBody As Action(Of XmlWriter)) As Byte()
		Using lStream As New MemoryStream
			Using lWriter As XmlWriter = XmlWriter.Create(lStream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
				lWriter.WriteStartDocument()
				lWriter.WriteStartElement("soap", "Envelope", SoapNamespace)
				lWriter.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
				lWriter.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
				lWriter.WriteStartElement("soap", "Body", SoapNamespace)
				uWriteBody(lWriter)
				lWriter.WriteEndElement()
				lWriter.WriteEndElement()
				lWriter.WriteEndDocument()
			End Using
			Return lStream.ToArray()
		End Using
	End Function

	Private Sub send(ByVal uResponse As HttpListenerResponse, ByVal uStatusCode As Integer, ByVal uBody As Byte())
		uResponse.StatusCode = uStatusCode
		uResponse.ContentType = "text/xml; charset=utf-8"
		uResponse.ContentLength64 = uBody.Length
		uResponse.OutputStream.Write(uBody, 0, uBody.Length)
		uResponse.Close()
	End Sub

End Module

''' <summary>
''' A request that is not one of the four operations in the client's form: answered with a
''' soap:Client fault.
''' </summary>
Friend Class SoapClientFault
	Inherits Exception

	Public Sub New(ByVal uMessage As String)
		MyBase.New(uMessage)
	End Sub
End Class
