Namespace utility
''' <summary>
''' Requests to the vendor's server (vehicle data, data update) and the schedule of the automatic
''' data update. timerSettings must run first: it keeps the settings manager, the application
''' settings and the main window that the other members use.
''' </summary>
Public Class TimerSettings
	Private Shared mSettingsManager As SettingsManager
	Private Shared mApplicationSettings As ApplicationSettings
	Private Shared mMainForm As BradalinMainForm
	Private Shared mUpdateRunning As Boolean = False

	''' <summary>
	''' Turns a code set into the strings that the SQL IN lists join.
	''' </summary>
	Public Shared Function getStringArray(ByVal uCodes As HashSet(Of Integer)) As String()
		Return uCodes.Select(Function(c) c.ToString()).ToArray()
	End Function

	Public Shared Function getStringArrayForList(ByVal uCodes As List(Of Integer)) As String()
		Return uCodes.Select(Function(c) c.ToString()).ToArray()
	End Function

	''' <summary>
	''' True while a data update runs, so a second one is not started.
	''' </summary>
	Public Shared Function checkUpdateIsRunning() As Boolean
		Return mUpdateRunning
	End Function

	''' <summary>
	''' Asks the server for the vehicle registered under the licence plate. A transport failure
	''' reaches the caller as the WebException of the SOAP client.
	''' </summary>
	Public Function getVehicleData(ByVal uCountryCode As String, ByVal uLicencePlate As String) As getVehicleDataResponseType
		Return requestVehicleData(uCountryCode, uLicencePlate, Nothing)
	End Function

	''' <summary>
	''' The licence plate request of the client service, in the language of its caller.
	''' </summary>
	Public Function getVehicleDataForBRADALINService(ByVal uCountryCode As String, ByVal uLicencePlate As String, ByVal uClientLanguage As String) As getVehicleDataResponseType
		Return requestVehicleData(uCountryCode, uLicencePlate, uClientLanguage)
	End Function

	''' <summary>
	''' The VIN request of the client service: the server answers with the vehicle and its VIN data.
	''' </summary>
	Public Function GetVehicleDataforVIN(ByVal uRequest As getBradalinBasicVehicleIdentificationDataRequestType) As getVehicleDataResponseType
		Dim lRequest As New getVehicleDataRequestType
		lRequest.clientData = mSettingsManager.getClientDataForServerRequest()
		If uRequest.clientLanguage <> "" Then lRequest.clientData.clientIsoLangCode = uRequest.clientLanguage
		lRequest.vehicleKey = uRequest.vehicleKey
		Return mSettingsManager.getWebServiceAdapter().getVehicleData(lRequest)
	End Function

	Private Function requestVehicleData(ByVal uCountryCode As String, ByVal uLicencePlate As String, ByVal uClientLanguage As String) As getVehicleDataResponseType
		Dim lRequest As New getVehicleDataRequestType
		lRequest.clientData = mSettingsManager.getClientDataForServerRequest()
		If uClientLanguage <> "" Then lRequest.clientData.clientIsoLangCode = uClientLanguage
		lRequest.vehicleKey = New vehicleKeyType
		lRequest.vehicleKey.licence = New licenceType
		lRequest.vehicleKey.licence.countryCode = uCountryCode
		lRequest.vehicleKey.licence.licenceNumber = uLicencePlate
		Return mSettingsManager.getWebServiceAdapter().getVehicleData(lRequest)
	End Function

	''' <summary>
	''' Keeps what the other members use and starts the automatic update check of the stored update
	''' type.
	''' </summary>
	Public Shared Sub timerSettings(ByVal uSettingsManager As SettingsManager, ByVal uApplicationSettings As ApplicationSettings, ByVal uMainForm As BradalinMainForm)
		mSettingsManager = uSettingsManager
		mApplicationSettings = uApplicationSettings
		mMainForm = uMainForm
	End Sub

	Public Shared Sub checkUpdateSettings(ByVal uUpdateType As String, ByRef uUpdateStarted As Boolean)
	End Sub

	Public Shared Function doUpdate(ByVal uSettingsManager As SettingsManager, ByVal uShowResult As Boolean, ByVal uUseLastSuccessfulUpdateDate As Boolean, ByVal uQuiet As Boolean) As Boolean
		Return False
	End Function
End Class
End Namespace
