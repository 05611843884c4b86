Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Xml.Linq

''' <summary>
''' The local client service as another program uses it: plain SOAP requests over HTTP to the
''' service the running program starts on the port of its settings, answered from the client
''' database of the program folder, by the stand-in server or by the user in the main window.
''' </summary>
<Collection("main window")>
Public Class ClientServiceTests
	Implements IDisposable

	Private ReadOnly mWindow As MainWindowFixture
	Private ReadOnly mSettings As dorsario.SettingsManager
	Private ReadOnly mUrl As String

	Public Sub New(ByVal uWindow As MainWindowFixture)
		mWindow = uWindow
		' Calls on the window's thread run with this thread's culture; the program's is de-DE.
		CultureInfo.CurrentCulture = New CultureInfo("de-DE")
		mSettings = CType(GetType(dorsario.BradalinMainForm).GetField("mSettingsManager", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mWindow.Window), dorsario.SettingsManager)
		Dim lPort As Integer = StandInServer.FreePort()
		mUrl = "http://localhost:" & lPort & "/BradalinClientServices"
		' As the start does with BradalinClientServices enabled in settings.xml.
		mWindow.OnWindow(Sub()
							 mSettings.setGlobalSettings(lPort, True)
							 dorsario.clientservices.BradalinClientServiceHost.startService()
						 End Sub)
		' The host listens once it serves its metadata.
		Assert.NotNull(MainWindowFixture.WaitFor(Function()
													 Using lClient As New WebClient With {.Proxy = Nothing}
														 Return lClient.DownloadString(mUrl & "?wsdl")
													 End Using
												 End Function, 30))
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		mWindow.OnWindow(Sub()
							 dorsario.clientservices.BradalinClientServiceHost.stopService()
							 mSettings.setGlobalSettings(8081, False)
						 End Sub)
	End Sub

	<Fact>
	Public Sub HsnTsnRequestIsAnsweredWithTheRescueSheetsOfTheClientDatabase()
		Dim lResult As XElement = Ask("<vehicleKey><hsnTsn><hsn>0005</hsn><tsn>ABC</tsn></hsnTsn></vehicleKey><clientLanguage>en</clientLanguage><dataLanguagePriority>en</dataLanguagePriority>")
		Assert.Equal(" OK", Status(lResult))
		Assert.Equal({"01-023-0045"}, lResult.Elements("vehicleAndRescueSheetDataList").Select(Function(e) e.Element("rescueSheetID").Value))
		Assert.Equal("Saloon", lResult.Element("vehicleAndRescueSheetDataList").Element("karosserieAv").Element("value").Value)
	End Sub

	<Fact>
	Public Sub LicencePlateRequestIsAnsweredThroughTheServer()
		Using lServer As New StandInServer("servicedata")
			mWindow.OnWindow(Sub()
								 mSettings.setServerDorsario(lServer.Url)
								 mSettings.getWebServiceAdapter(True)
							 End Sub)
			Dim lResult As XElement = Ask("<vehicleKey><licence><countryCode>D</countryCode><licenceNumber>B AB 1234</licenceNumber></licence></vehicleKey><clientLanguage>de</clientLanguage><dataLanguagePriority>de</dataLanguagePriority>")
			Assert.Equal("SAMPLE00000000045", lResult.Element("vehicleData").Element("vin").Value)
			Assert.Equal({"01-023-0045"}, lResult.Elements("vehicleAndRescueSheetDataList").Select(Function(e) e.Element("rescueSheetID").Value))
		End Using
	End Sub

	<Fact>
	Public Sub WrongOrMissingVehicleKeysAreAnsweredWithTheirCodes()
		Assert.Equal("50002 Die HSN muss genau 4 Zeichen lang sein.", Status(Ask("<vehicleKey><hsnTsn><hsn>005</hsn><tsn>ABC</tsn></hsnTsn></vehicleKey><clientLanguage>de</clientLanguage>")))
		Assert.Equal("0 Please specify any of the vehiclekey", Status(Ask("<clientLanguage>de</clientLanguage>")))
		Assert.Equal("0 Please specify any of the vehiclekey", Status(Ask("<vehicleKey/><clientLanguage>de</clientLanguage>")))
		' Without customer right 3 a VIN is not looked up.
		Assert.StartsWith("50001 Fahrzeugidentifikation", Status(Ask("<vehicleKey><vin><vin>SAMPLE00000000045</vin></vin></vehicleKey><clientLanguage>de</clientLanguage>")))
		Assert.Equal("50001 Bitte nur einen Fahrzeugschlüssel angeben.", Status(Ask("<vehicleKey><licence><countryCode>D</countryCode><licenceNumber>B AB 1234</licenceNumber></licence><hsnTsn><hsn>0005</hsn><tsn>ABC</tsn></hsnTsn></vehicleKey><clientLanguage>de</clientLanguage>")))
	End Sub

	<Fact>
	Public Sub RequestDeclinedInTheMainWindowIsAnswered50000()
		SetUserInteraction("True")
		Try
			Dim lCall As Task(Of XElement) = Task.Run(Function() Ask("<vehicleKey><hsnTsn><hsn>0005</hsn><tsn>ABC</tsn></hsnTsn></vehicleKey><clientLanguage>de</clientLanguage><dataLanguagePriority>de</dataLanguagePriority>"))
			Assert.Equal("Anfrage eines anderen Programms", mWindow.Answer("No", 30))
			Assert.Equal("50000 Die Anfrage wurde vom Benutzer abgelehnt.", Status(lCall.Result))
		Finally
			SetUserInteraction("False")
		End Try
	End Sub

	''' <summary>
	''' A port that another program holds: the start of the service says so to the program's
	''' start, which then offers to switch the service off.
	''' </summary>
	<Fact>
	Public Sub ServiceOnAPortInUseReportsThatItCannotListen()
		Dim lOther As New TcpListener(IPAddress.Any, 0)
		lOther.Start()
		Try
			mWindow.OnWindow(Sub()
								 mSettings.setGlobalSettings(CType(lOther.LocalEndpoint, IPEndPoint).Port, True)
								 Assert.ThrowsAny(Of Exception)(Sub() dorsario.clientservices.BradalinClientServiceHost.startService())
							 End Sub)
		Finally
			lOther.Stop()
		End Try
	End Sub

	''' <summary>
	''' Posts a getBradalinBasicVehicleIdentificationData request with the given request content
	''' and returns the response's result element.
	''' </summary>
	Private Function Ask(ByVal uRequest As String) As XElement
		Using lClient As New WebClient With {.Proxy = Nothing, .Encoding = Text.Encoding.UTF8}
			lClient.Headers("Content-Type") = "text/xml; charset=utf-8"
			lClient.Headers("SOAPAction") = """http://tempuri.org/IBradalinClientService/getBradalinBasicVehicleIdentificationData"""
			Dim lAnswer As String = lClient.UploadString(mUrl, "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>" &
				"<t:getBradalinBasicVehicleIdentificationData xmlns:t=""http://tempuri.org/""><t:bradalinBasicVehicleIdentificationDataRequest>" & uRequest &
				"</t:bradalinBasicVehicleIdentificationDataRequest></t:getBradalinBasicVehicleIdentificationData></s:Body></s:Envelope>")
			Return XDocument.Parse(lAnswer).Descendants(XName.Get("getBradalinBasicVehicleIdentificationDataResult", "http://tempuri.org/")).Single()
		End Using
	End Function

	''' <summary>
	''' Message code (empty when not specified) and text of the response status.
	''' </summary>
	Private Shared Function Status(ByVal uResult As XElement) As String
		Dim lStatus As XElement = uResult.Element("responseStatus").Element("status")
		Return CStr(lStatus.Attribute("messageCode")) & " " & lStatus.Value
	End Function

	Private Shared Sub SetUserInteraction(ByVal uValue As String)
		Using lConnection As New SQLiteConnection("Data Source=" & Path.Combine(ProgramDir, "data", "dorsario.db"))
			lConnection.Open()
			Using lCommand As New SQLiteCommand("update property set value='" & uValue & "' where key='service.userinteraction.hsntsn'", lConnection)
				lCommand.ExecuteNonQuery()
			End Using
		End Using
	End Sub
End Class
