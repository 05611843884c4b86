' Stands in for the vendor's SOAP server: the work of its four operations, done on the files of
' one data folder (plates.tsv, dorsario.db, pdf/*.pdf, image/*.jpg).
Imports System.Security.Cryptography
Imports dorsario

''' <summary>
''' Answers the operations of the program's DorsarioAdapterService. Every call reads the data
''' folder afresh, so files changed while the server runs are seen by the next call.
''' </summary>
Public Class DorsarioService
	Private Const PlatesFile As String = "plates.tsv"
	Private Const DatabaseFile As String = "dorsario.db"

	' Columns of plates.tsv.
	Private Const ColCountry As Integer = 0
	Private Const ColPlate As Integer = 1
	Private Const ColHsn As Integer = 2
	Private Const ColTsn As Integer = 3
	Private Const ColFuelName As Integer = 4
	Private Const ColFuelCategory As Integer = 5
	Private Const ColFuelType As Integer = 6
	Private Const ColVin As Integer = 7
	Private Const ColDatECode As Integer = 8
	Private Const ColColour As Integer = 9
	Private Const ColumnCount As Integer = 10

	Private ReadOnly mDataFolder As String

	Public Sub New(ByVal uDataFolder As String)
		mDataFolder = Path.GetFullPath(uDataFolder)
	End Sub

	''' <summary>
	''' A licence key finds the rows of plates.tsv with that country and plate (spaces and case
	''' ignored) and answers their vehicle data. A VIN key finds the rows with that VIN and answers
	''' their vehicle data and VIN data (DAT code, colour). No match answers severity 1 without
	''' vehicle data, which the program reports as "no vehicle found".
	''' </summary>
	Public Function getVehicleData(ByVal uRequest As getVehicleDataRequestType) As getVehicleDataResponseType
		Dim lKey As vehicleKeyType = uRequest.vehicleKey
		Dim lResponse As New getVehicleDataResponseType
		Dim lRows As List(Of String())
		Dim lAsked As String

		If lKey IsNot Nothing AndAlso lKey.licence IsNot Nothing Then
			Dim lCountry As String = normalize(lKey.licence.countryCode)
			Dim lPlate As String = normalize(lKey.licence.licenceNumber)
			lAsked = "licence plate " & lKey.licence.countryCode & " " & lKey.licence.licenceNumber
			lRows = readPlates().Where(Function(r) normalize(r(ColCountry)) = lCountry AndAlso normalize(r(ColPlate)) = lPlate).ToList()
		ElseIf lKey IsNot Nothing AndAlso lKey.vin IsNot Nothing Then
			Dim lVin As String = normalize(lKey.vin.vin)
			lAsked = "VIN " & lKey.vin.vin
			lRows = readPlates().Where(Function(r) normalize(r(ColVin)) = lVin).ToList()
			If lRows.Count > 0 Then lResponse.vinData = lRows.Select(AddressOf toVinData).ToArray()
		Else
			Throw New SoapClientFault("getVehicleDataRequest.vehicleKey holds neither licence nor vin.")
		End If

		If lRows.Count = 0 Then
			lResponse.responseStatus = status(1, 50004, "No vehicle was found for " & lAsked & ".")
		Else
			lResponse.responseStatus = status(0, 0, lRows.Count & " vehicle(s) found for " & lAsked & ".")
			lResponse.vehicleData = lRows.Select(AddressOf toVehicleData).ToArray()
		End If
		Return lResponse
	End Function

	''' <summary>
	''' This server activates nothing: every request is refused with severity 2 and no customer
	''' data.
	''' </summary>
	Public Function activateApplication(ByVal uRequest As activateApplicationRequestType) As activateApplicationResponseType
		Dim lResponse As New activateApplicationResponseType
		lResponse.responseStatus = status(2, 40001, "Activation refused: this server activates no application (customer number '" & uRequest.datCustomerNumber & "').")
		Return lResponse
	End Function

	''' <summary>
	''' Lists the data files changed after lastUpdate (file modification time), or all of them when
	''' lastUpdate is not given, with size and MD5.
	''' </summary>
	Public Function updateDorsarioData(ByVal uRequest As updateDorsarioDataRequestType) As updateDorsarioDataResponseType
		Dim lFiles As IEnumerable(Of KeyValuePair(Of String, FileInfo)) = dataFiles()
		If uRequest.lastUpdateSpecified Then
			Dim lSince As Date = uRequest.lastUpdate.ToUniversalTime()
			lFiles = lFiles.Where(Function(f) f.Value.LastWriteTimeUtc > lSince)
		End If

		Dim lResponse As New updateDorsarioDataResponseType
		lResponse.fileList = lFiles.Select(Function(f) New basicFileListType With {
			.fileType = f.Key,
			.fileName = f.Value.Name,
			.fileSize = f.Value.Length,
			.md5 = md5Of(f.Value.FullName)}).ToArray()
		lResponse.responseStatus = status(0, 0, lResponse.fileList.Length & " file(s) " & If(uRequest.lastUpdateSpecified, "changed since " & uRequest.lastUpdate.ToString("o"), "in the full update") & ".")
		Return lResponse
	End Function

	''' <summary>
	''' The content of one file of the list that updateDorsarioData gives, named by its type and
	''' bare file name. A name with path parts or one not in the list is refused with severity 2.
	''' </summary>
	Public Function downloadDorsarioData(ByVal uRequest As downloadDorsarioDataRequestType) As downloadDorsarioDataResponseType
		Dim lResponse As New downloadDorsarioDataResponseType
		Dim lName As String = If(uRequest.fileName, "")

		If lName = "" OrElse lName.IndexOfAny({"/"c, "\"c, ":"c}) >= 0 OrElse lName = "." OrElse lName = ".." Then
			lResponse.responseStatus = status(2, 40002, "Refused: the file name '" & lName & "' is not a bare file name.")
			Return lResponse
		End If

		Dim lFile As FileInfo = dataFiles().Where(Function(f) f.Key = uRequest.fileType AndAlso f.Value.Name = lName).Select(Function(f) f.Value).FirstOrDefault()
		If lFile Is Nothing Then
			lResponse.responseStatus = status(2, 40004, "No file '" & lName & "' of type '" & uRequest.fileType & "'.")
		Else
			lResponse.fileContent = File.ReadAllBytes(lFile.FullName)
			lResponse.responseStatus = status(0, 0, lFile.Name & ": " & lResponse.fileContent.Length & " bytes.")
		End If
		Return lResponse
	End Function

	''' <summary>
	''' The files a client can fetch, by type: dorsario.db as "database", pdf/*.pdf as "pdf",
	''' image/*.jpg as "image".
	''' </summary>
	Private Function dataFiles() As List(Of KeyValuePair(Of String, FileInfo))
		Dim lFiles As New List(Of KeyValuePair(Of String, FileInfo))
		Dim lDatabase As New FileInfo(Path.Combine(mDataFolder, DatabaseFile))
		If lDatabase.Exists Then lFiles.Add(New KeyValuePair(Of String, FileInfo)("database", lDatabase))
		For Each lType In {New With {.Name = "pdf", .Folder = "pdf", .Pattern = "*.pdf"}, New With {.Name = "image", .Folder = "image", .Pattern = "*.jpg"}}
			Dim lFolder As New DirectoryInfo(Path.Combine(mDataFolder, lType.Folder))
			If lFolder.Exists Then
				For Each lFile In lFolder.GetFiles(lType.Pattern).OrderBy(Function(f) f.Name, StringComparer.Ordinal)
					lFiles.Add(New KeyValuePair(Of String, FileInfo)(lType.Name, lFile))
				Next
			End If
		Next
		Return lFiles
	End Function

	Private Shared Function md5Of(ByVal uPath As String) As String
		Using lMd5 As MD5 = MD5.Create(), lStream As FileStream = File.OpenRead(uPath)
			Return String.Concat(lMd5.ComputeHash(lStream).Select(Function(b) b.ToString("x2")))
		End Using
	End Function

	''' <summary>
	''' The rows of plates.tsv: lines starting with # are comments, the first other line is the
	''' header. A row with too few columns is an error of the data folder and fails the call.
	''' </summary>
	Private Function readPlates() As List(Of String())
		Dim lRows As New List(Of String())
		Dim lLines As String() = File.ReadAllLines(Path.Combine(mDataFolder, PlatesFile))
		Dim lHeaderRead As Boolean = False
		For i As Integer = 0 To lLines.Length - 1
			If lLines(i).Trim() = "" OrElse lLines(i).StartsWith("#") Then Continue For
			If Not lHeaderRead Then
				lHeaderRead = True
				Continue For
			End If
			Dim lRow As String() = lLines(i).Split(ControlChars.Tab)
			If lRow.Length < ColumnCount Then
				Throw New InvalidDataException(PlatesFile & " line " & (i + 1) & " has " & lRow.Length & " columns, not " & ColumnCount & ".")
			End If
			lRows.Add(lRow)
		Next
		Return lRows
	End Function

	Private Shared Function normalize(ByVal uValue As String) As String
		Return If(uValue, "").Replace(" ", "").ToUpperInvariant()
	End Function

	Private Shared Function toVehicleData(ByVal uRow As String()) As vehicleDataType
		Dim lData As New vehicleDataType
		lData.kbaKeyType = New kbaKeyType With {.hsn = uRow(ColHsn), .tsn = uRow(ColTsn)}
		lData.fuelName = uRow(ColFuelName)
		lData.fuelCategory = Integer.Parse(uRow(ColFuelCategory))
		lData.fuelType = uRow(ColFuelType)
		lData.vin = uRow(ColVin)
		Return lData
	End Function

	Private Shared Function toVinData(ByVal uRow As String()) As vinDataType
		Dim lData As New vinDataType
		lData.datECode = uRow(ColDatECode)
		lData.vehicleColour = {uRow(ColColour)}
		Return lData
	End Function

	''' <summary>
	''' A status with severity 0 (INFO), 1 (WARNING) or 2 (ERROR). The message is repeated as the
	''' one status detail, because the program's result dialog lists the details and expects the
	''' list to be there.
	''' </summary>
	Private Shared Function status(ByVal uSeverity As Short, ByVal uMessageCode As Integer, ByVal uMessage As String) As responseStatusType
		Dim lStatus As New statusType
		lStatus.severityCode = uSeverity
		lStatus.severityCodeSpecified = True
		lStatus.severityText = {"INFO", "WARNING", "ERROR"}(uSeverity)
		lStatus.messageCode = uMessageCode
		lStatus.messageCodeSpecified = True
		lStatus.Value = uMessage
		Dim lResponseStatus As New responseStatusType
		lResponseStatus.status = lStatus
		lResponseStatus.statusDetail = {lStatus}
		Return lResponseStatus
	End Function
End Class
