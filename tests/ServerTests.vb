Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq

''' <summary>
''' A loopback server that answers every getVehicleData call with the given content of its
''' response element: an answer the stand-in never gives.
''' </summary>
Public Class TestResponder
	Implements IDisposable

	Public ReadOnly Port As Integer = StandInServer.FreePort()
	Private ReadOnly mListener As New HttpListener

	Public Sub New(ByVal uResponseContent As String)
		Dim lBody As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
			"<getVehicleDataResponse xmlns=""http://service.dorsario.example/""><getVehicleDataResponse xmlns="""">" & uResponseContent & "</getVehicleDataResponse></getVehicleDataResponse></soap:Body></soap:Envelope>")
		mListener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
		mListener.Start()
		Dim lThread As New Thread(Sub()
									  Try
										  Do
											  Dim lContext As HttpListenerContext = mListener.GetContext()
											  lContext.Response.ContentType = "text/xml; charset=utf-8"
											  lContext.Response.OutputStream.Write(lBody, 0, lBody.Length)
											  lContext.Response.Close()
										  Loop
									  Catch
									  End Try
								  End Sub)
		lThread.IsBackground = True
		lThread.Start()
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		mListener.Close()
	End Sub
End Class

''' <summary>
''' The vendor server's jobs as the user meets them: the licence plate search, registration and
''' proxy settings, with the stand-in server behind the program. The plate panel stays disabled
''' (no customer right 2); its search is begun behind that check with its own code.
''' </summary>
<Collection("main window")>
Public Class ServerTests
	Implements IDisposable

	Private ReadOnly mWindow As MainWindowFixture
	Private ReadOnly mServer As New StandInServer
	Private ReadOnly mSettings As dorsario.SettingsManager
	Private ReadOnly mOpened As String = Path.Combine(ProgramDir, "opened.txt")
	Private ReadOnly mPath As String = Environment.GetEnvironmentVariable("PATH")
	Private ReadOnly mServerBefore As String
	Private ReadOnly mCulture As CultureInfo = CultureInfo.CurrentCulture

	Public Sub New(ByVal uWindow As MainWindowFixture)
		mWindow = uWindow
		mWindow.CloseOtherWindows()
		' Calls on the window's thread run with this thread's culture; the program's settings
		' need a specific one (the window's own is de-DE).
		CultureInfo.CurrentCulture = New CultureInfo("de-DE")
		mSettings = CType(GetType(dorsario.BradalinMainForm).GetField("mSettingsManager", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mWindow.Window), dorsario.SettingsManager)
		mServerBefore = mSettings.getSettings().clientSettings.serverDorsario
		Try
			UseServer(mServer.Url)
		Catch
			' A failed constructor gets no Dispose.
			mServer.Dispose()
			Throw
		End Try
		' The desktop opener records what the program hands it.
		Dim lBin As String = Path.Combine(ProgramDir, "openerbin")
		Directory.CreateDirectory(lBin)
		File.WriteAllText(Path.Combine(lBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & mOpened & "'" & vbLf)
		Process.Start("chmod", "+x """ & Path.Combine(lBin, "xdg-open") & """").WaitForExit()
		File.Delete(mOpened)
		Environment.SetEnvironmentVariable("PATH", lBin & ":" & mPath)
	End Sub

	''' <summary>
	''' Points the program at a server as settings.xml's serverDorsario does.
	''' </summary>
	Private Sub UseServer(ByVal uUrl As String)
		mWindow.OnWindow(Sub()
							 mSettings.setServerDorsario(uUrl)
							 mSettings.getWebServiceAdapter(True)
						 End Sub)
	End Sub

	Private Function Opened() As String
		Return If(File.Exists(mOpened), File.ReadAllText(mOpened), "")
	End Function

	''' <summary>
	''' Runs the licence plate search's own code on the window's thread, as the search button
	''' does behind the right-2 check; uAnswer answers what it shows meanwhile.
	''' </summary>
	Private Sub SearchPlate(ByVal uPlate As String, Optional ByVal uAnswer As Action = Nothing)
		Dim lSearch As MethodInfo = GetType(dorsario.BradalinMainForm).GetMethod("getVehicleDataFromLicencePlate", BindingFlags.NonPublic Or BindingFlags.Instance)
		Dim lResult As IAsyncResult = mWindow.Window.BeginInvoke(Sub() lSearch.Invoke(mWindow.Window, {"D", uPlate}))
		If uAnswer IsNot Nothing Then uAnswer()
		mWindow.EndCall(lResult)
	End Sub

	''' <summary>
	''' Starts a click whose handler shows a modal form, without waiting for it.
	''' </summary>
	Private Function Click(ByVal uClick As Action) As IAsyncResult
		Return mWindow.Window.BeginInvoke(uClick)
	End Function

	Private Function OpenForm(ByVal uType As Type) As Form
		Dim lForm As Form = MainWindowFixture.WaitFor(Function() mWindow.OnWindow(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) uType.IsInstanceOfType(f) AndAlso f.Visible)), 30)
		Assert.True(lForm IsNot Nothing, "no open " & uType.Name)
		Return lForm
	End Function

	''' <summary>
	''' Opens Settings > proxy settings, lets uChange fill in the dialog and confirms it.
	''' </summary>
	Private Sub SetProxy(ByVal uChange As Action(Of dorsario.FormProxyConfiguration))
		Dim lDialog As IAsyncResult = Click(Sub() mWindow.Window.menuItemProxySettings.PerformClick())
		Dim f As dorsario.FormProxyConfiguration = CType(OpenForm(GetType(dorsario.FormProxyConfiguration)), dorsario.FormProxyConfiguration)
		mWindow.OnWindow(Sub()
							 Try
								 uChange(f)
								 f.btOK.PerformClick()
							 Finally
								 If f.Visible Then f.Close()
							 End Try
						 End Sub)
		Assert.True(lDialog.AsyncWaitHandle.WaitOne(10000))
	End Sub

	''' <summary>
	''' The licence plate request of the program with the adapter it holds now.
	''' </summary>
	Private Function RequestVehicle() As dorsario.getVehicleDataResponseType
		Return mWindow.OnWindow(Function() New dorsario.utility.TimerSettings().getVehicleData("D", "B AB 1234"))
	End Function

	''' <summary>
	''' The open message box's title and text, then answers it: on the display, a click on uButton
	''' or uKey; else by the button's own click.
	''' </summary>
	Private Function AnswerMessage(Optional ByVal uButton As String = "OK", Optional ByVal uKey As String = Nothing, Optional ByVal uOnDisplay As Boolean = True) As String
		Dim lBox As Form = MainWindowFixture.WaitFor(Function() mWindow.OnWindow(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)), 30)
		Assert.True(lBox IsNot Nothing, "no message box")
		Dim lText As String = mWindow.OnWindow(Function() CStr(lBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lBox)))
		Return If(uOnDisplay, mWindow.AnswerOnDisplay(lBox, uButton, uKey), mWindow.Answer(uButton)) & ": " & lText
	End Function

	<Fact>
	Public Sub PlateSearchFillsTheVehicleNarrowsTheListsAndOpensTheCard()
		Dim w As dorsario.BradalinMainForm = mWindow.Window
		Assert.False(mWindow.OnWindow(Function() w.tableCellKbaVehicleIdentification.Enabled), "plate panel enabled without customer right 2")
		mWindow.OnWindow(Sub() If Not w.menuItemAutoOpenRescueCard.Checked Then w.menuItemAutoOpenRescueCard.PerformClick())
		Try
			SearchPlate("B AB 1234")

			mWindow.OnWindow(Sub()
								 Assert.Equal("0005 / ABC", w.tbKbaKey.Text)
								 Assert.Equal("Benzin", w.tbKbaFuelType.Text)
								 Assert.Equal("SAMPLE00000000045", w.tbVIN.Text)
								 Assert.Equal("Aurelia", w.cbHersteller.Text)
								 Assert.Equal(1, w.cbHersteller.Items.Count)
								 Assert.False(w.cbHersteller.Enabled)
								 Assert.Equal("01-023-0045", w.textRescueCardId.Text)
							 End Sub)
			Assert.Contains("getVehicleData", mServer.Log)
			Assert.NotNull(MainWindowFixture.WaitFor(Function() If(Opened().Contains("01-023-0045.pdf"), "", Nothing)))
		Finally
			mWindow.OnWindow(Sub() If w.menuItemAutoOpenRescueCard.Checked Then w.menuItemAutoOpenRescueCard.PerformClick())
		End Try
	End Sub

	''' <summary>
	''' A plate typed into the box (xdotool) and searched with its button, behind the right-2 check:
	''' with "Formatieren" a space leads to the next field of the mask, from a prefix of one and of
	''' two letters; without it the plate is searched as typed.
	''' </summary>
	<Fact>
	Public Sub TypedPlateIsSearchedWithTheFieldsTheUserTyped()
		Dim w As dorsario.BradalinMainForm = mWindow.Window
		Dim lSent As FieldInfo = GetType(dorsario.BradalinMainForm).GetField("licencePlateNumber", BindingFlags.NonPublic Or BindingFlags.Instance)
		Try
			For Each lPlate In {({"B AB 1234", "B  AB1234", "SAMPLE00000000045"}), ({"HH LG 51", "HH LG  51", "SAMPLE00000000051"}), ({"M XY 987", "M XY 987", "SAMPLE00000000050"})}
				mWindow.OnWindow(Sub()
									 w.tableCellKbaVehicleIdentification.Enabled = True
									 w.cbLicenseNumberAutoFormat.Checked = lPlate(0) <> "M XY 987"
									 w.tbVehicleLicenceNumber.Text = ""
									 w.Activate()
								 End Sub)
				mWindow.WaitUntilActive()
				mWindow.OnWindow(Sub()
									 w.tbVehicleLicenceNumber.Focus()
									 w.tbVehicleLicenceNumber.SelectionStart = 0
								 End Sub)
				mWindow.PressKeys("type --delay 100 """ & lPlate(0) & """")
				Assert.NotNull(MainWindowFixture.WaitFor(Function() If(mWindow.OnWindow(Function() w.tbVehicleLicenceNumber.Text.Replace(" ", "")) = lPlate(0).Replace(" ", ""), "", Nothing)))
				Dim lSearch As IAsyncResult = Click(Sub() w.btnLicenseSearch.PerformClick())
				' The sample data holds two vehicles for 0005 / XYZ: they are chosen by hand.
				If lPlate(0) <> "B AB 1234" Then Assert.StartsWith("Manuelle Auswahl erforderlich", AnswerMessage())
				mWindow.EndCall(lSearch)
				Assert.Equal(lPlate(1), CStr(mWindow.OnWindow(Function() lSent.GetValue(w))))
				Assert.Equal(lPlate(2), mWindow.OnWindow(Function() w.tbVIN.Text))
			Next
		Finally
			mWindow.OnWindow(Sub()
								 w.cbLicenseNumberAutoFormat.Checked = True
								 w.tableCellKbaVehicleIdentification.Enabled = False
							 End Sub)
		End Try
	End Sub

	<Fact>
	Public Sub PlateSearchShowsEachKindOfFailure()
		Dim w As dorsario.BradalinMainForm = mWindow.Window

		' No vehicle: the stand-in's answer for a plate not in its table.
		Dim lNoVehicleTitle As String = New dorsario.exceptions.NoVehicleDataDeliveredException("").MessageTitle
		' While the search shows it, the search's filter still holds clicks and keys meant for the
		' window, and lets the message box have its own.
		SearchPlate("X YZ 999", Sub()
									Dim lBox As Form = OpenForm(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm"))
									For Each lMessage In {&H201, &H100}
										Assert.True(mWindow.OnWindow(Function() w.PreFilterMessage(Message.Create(w.btnLicenseSearch.Handle, lMessage, IntPtr.Zero, IntPtr.Zero))))
										Assert.False(mWindow.OnWindow(Function() w.PreFilterMessage(Message.Create(lBox.Handle, lMessage, IntPtr.Zero, IntPtr.Zero))))
									Next
									Assert.StartsWith(lNoVehicleTitle & ": ", AnswerMessage())
								End Sub)
		Assert.Equal("", mWindow.OnWindow(Function() w.tbKbaKey.Text))

		' A response without a status, and one with severity 2.
		Using lResponder As New TestResponder("")
			UseServer("http://127.0.0.1:" & lResponder.Port)
			SearchPlate("B AB 1234", Sub() Assert.Equal("Server-Kommunikationsfehler", AnswerMessage(uKey:="Return").Split(":"c)(0)))
		End Using
		Using lResponder As New TestResponder("<responseStatus><status severityCode=""2"" severityText=""ERROR"" messageCode=""40009"">Wartungsarbeiten</status><statusDetail severityCode=""2"" severityText=""ERROR"" messageCode=""40009"">Wartungsarbeiten</statusDetail></responseStatus>")
			UseServer("http://127.0.0.1:" & lResponder.Port)
			SearchPlate("B AB 1234")
			Dim lResult As dorsario.FormWebRequestResult = CType(OpenForm(GetType(dorsario.FormWebRequestResult)), dorsario.FormWebRequestResult)
			Assert.Equal("Wartungsarbeiten", mWindow.OnWindow(Function() lResult.message.Text))
			mWindow.OnWindow(Sub() lResult.Close())
		End Using

		' Transport failure: the server is gone.
		UseServer(mServer.Url)
		mServer.Dispose()
		SearchPlate("B AB 1234", Sub() Assert.Contains("WebException", AnswerMessage()))
		Assert.Equal("", mWindow.OnWindow(Function() w.tbKbaKey.Text))
	End Sub

	<Fact>
	Public Sub LocalSearchesFindTheVehicleWithoutTheServer()
		Dim w As dorsario.BradalinMainForm = mWindow.Window

		' HSN and TSN as seven characters, in the box without the plate format (switched off with
		' the box empty); other lengths are refused with a message.
		mWindow.OnWindow(Sub()
							 w.tbVehicleLicenceNumber.Text = ""
							 w.cbLicenseNumberAutoFormat.Checked = False
							 w.tbVehicleLicenceNumber.Text = "06030"
						 End Sub)
		Dim lSearch As IAsyncResult = Click(Sub() w.menuLocalHsnTsnSearch.PerformClick())
		Assert.Contains("7 Zeichen", AnswerMessage(uKey:="Return"))
		mWindow.EndCall(lSearch)
		mWindow.OnWindow(Sub()
							 w.tbVehicleLicenceNumber.Text = "0603005"
							 w.menuLocalHsnTsnSearch.PerformClick()
							 w.cbLicenseNumberAutoFormat.Checked = True
							 Assert.Equal("0603 / 005", w.tbKbaKey.Text)
							 Assert.Equal("Testkraftstoff lokale HSN-TSN-Suche", w.tbKbaFuelType.Text)
						 End Sub)

		' A plate starting with "__" is looked up in the local plate table.
		SearchPlate("__B AB 1234", Sub() AnswerMessage("Yes"))
		Assert.Equal("0005 / ABC", mWindow.OnWindow(Function() w.tbKbaKey.Text))
		Assert.DoesNotContain("getVehicleData", mServer.Log)
	End Sub

	<Fact>
	Public Sub RegistrationChecksTheNumberAndShowsTheServersRefusal()
		Dim lDialog As IAsyncResult = Click(Sub() mWindow.Window.menuItemCustomerData.PerformClick())
		Dim f As dorsario.FormDatCustomerSettings = CType(OpenForm(GetType(dorsario.FormDatCustomerSettings)), dorsario.FormDatCustomerSettings)

		mWindow.OnWindow(Sub() f.btShowPrivacyPolicy.PerformClick())
		Assert.NotNull(MainWindowFixture.WaitFor(Function() If(Opened().Contains("data/Datenschutzbestimmungen_de.pdf"), "", Nothing)))

		mWindow.OnWindow(Sub()
							 f.checkLicenseAgreement.Checked = True
							 f.datCustomer_datCustomerNumber.Text = "123456"
							 f.activationKey.Text = "KEY-4711"
						 End Sub)
		Click(Sub() f.form_datCustomerSettings_btActivate.PerformClick())
		Assert.Contains("Kundennummer hat ungültige Länge", AnswerMessage(uOnDisplay:=False))
		' The error icon stands at the customer number, not at the key.
		Assert.Equal({"Bitte eine DAT-Kundennummer mit 7 Stellen eingeben", ""}, mWindow.OnWindow(Function() {f.validateDatCustomerNumber.GetError(f.datCustomer_datCustomerNumber), f.validateActivationKey.GetError(f.activationKey)}))
		Assert.DoesNotContain("activateApplication", mServer.Log)

		' The user corrects the number and leaves the box for the button.
		mWindow.OnWindow(Sub()
							 f.datCustomer_datCustomerNumber.Focus()
							 f.datCustomer_datCustomerNumber.Text = "1234567"
							 f.form_datCustomerSettings_btActivate.Focus()
							 f.form_datCustomerSettings_btActivate.PerformClick()
						 End Sub)
		Dim lResult As dorsario.FormWebRequestResult = CType(OpenForm(GetType(dorsario.FormWebRequestResult)), dorsario.FormWebRequestResult)
		Assert.Contains("'1234567'", mWindow.OnWindow(Function() lResult.message.Text))
		Assert.Contains("activateApplication", mServer.Log)
		mWindow.OnWindow(Sub() lResult.Close())

		mWindow.Answer("Schließen")
		Assert.True(lDialog.AsyncWaitHandle.WaitOne(10000))
		Assert.False(mWindow.OnWindow(Function() mWindow.Window.tableCellKbaVehicleIdentification.Enabled))
	End Sub

	<Fact>
	Public Sub ProxySettingsAreStoredAndUsedForTheNextRequestAfterARestart()
		Try
			SetProxy(Sub(f)
						 f.rbManualProxy.Checked = True
						 f.tbProxyServer.Text = "127.0.0.1"
						 f.tbProxyServerPort.Text = "3128"
						 f.rbCredentialsManual.Checked = True
						 f.tbProxyUser.Text = "proxyuser"
						 f.tbProxyPassword.Text = "geheim"
					 End Sub)
			Dim lStored As XElement = mWindow.OnWindow(Function() XDocument.Load(Path.Combine(ProgramDir, "settings.xml"))).Descendants("proxyConfiguration").Single()
			Assert.Equal("MANUAL", lStored.Attribute("configType").Value)
			Assert.Equal("MANUAL", lStored.Element("proxyUserAuthentication").Attribute("proxyUserAuthenticationType").Value)
			Assert.Equal("proxyuser", lStored.Element("proxyUserAuthentication").Element("proxyUser").Value)
			Dim lPassword As String = lStored.Element("proxyUserAuthentication").Element("proxyPassword").Value
			Assert.NotEqual("", lPassword)
			Assert.DoesNotContain("geheim", lPassword)

			' A restart reads settings.xml again and builds the adapter of the next request.
			mWindow.OnWindow(Sub() mSettings.Load())
			Dim lProxy As WebProxy = CType(mWindow.OnWindow(Function() mSettings.getWebServiceAdapter(True).Proxy), WebProxy)
			Assert.Equal(New Uri("http://127.0.0.1:3128/"), lProxy.Address)
			Dim lCredential As NetworkCredential = CType(lProxy.Credentials, NetworkCredential)
			Assert.Equal("proxyuser:geheim", lCredential.UserName & ":" & lCredential.Password)

			' The dialog shows what was stored; the system's proxy (none here) and then no proxy
			' let the next request reach the server directly.
			SetProxy(Sub(f)
						 Assert.True(f.rbManualProxy.Checked)
						 Assert.Equal("geheim", f.tbProxyPassword.Text)
						 f.rbSystemProxy.Checked = True
						 f.rbCredentialsSystem.Checked = True
					 End Sub)
			Assert.Same(CredentialCache.DefaultCredentials, mWindow.OnWindow(Function() mSettings.getWebServiceAdapter().Proxy.Credentials))
			Assert.Equal("SAMPLE00000000045", RequestVehicle().vehicleData(0).vin)
			SetProxy(Sub(f) f.rbNoProxy.Checked = True)
			Assert.Null(mWindow.OnWindow(Function() mSettings.getWebServiceAdapter().Proxy))
			Assert.Equal("SAMPLE00000000045", RequestVehicle().vehicleData(0).vin)
		Finally
			mWindow.OnWindow(Sub()
								 Dim lConfiguration As dorsario.DorsarioSettings.UserConfiguration = mSettings.getUserConfiguration()
								 lConfiguration.proxyConfiguration = New dorsario.DorsarioSettings.ProxyConfiguration
								 mSettings.addOrReplaceUserConfiguration(lConfiguration)
							 End Sub)
		End Try
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Environment.SetEnvironmentVariable("PATH", mPath)
		mServer.Dispose()
		UseServer(mServerBefore)
		CultureInfo.CurrentCulture = mCulture
	End Sub
End Class
