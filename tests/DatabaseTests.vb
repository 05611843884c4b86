''' <summary>
''' The client database as the client service reads it: the file is copied into memory, and the
''' rescue sheets of an HSN/TSN are narrowed by the codes of its equipment vector.
''' </summary>
Public Class DatabaseTests
	Private Shared ReadOnly mFolder As String = MakeFolder()

	Private Shared Function MakeFolder() As String
		Dim lFolder As String = Path.Combine(ProgramDir, "databasetests")
		MakeDataFolder(lFolder)
		Return lFolder
	End Function

	''' <summary>
	''' The rescue sheets for 0005 / XYZ (vector codes 13 and 22) from the given zuordnung rows,
	''' each as motor, body, other 1 and other 2 code.
	''' </summary>
	Private Shared Function Sheets(ByVal ParamArray uRows As Integer()()) As String()
		Dim lDatabase As New dorsario.Database.ClientDatabase(Path.Combine(mFolder, "dorsario.db"), New dorsario.DorsarioSettings.LanguageList)
		Dim lCodes As Func(Of Integer, List(Of Integer)) = Function(i) uRows.Select(Function(r) r(i)).ToList()
		Return lDatabase.GetRescueSheetVehicleList("0005", "XYZ", New List(Of String) From {"0001300022"}, lCodes(0), lCodes(1), lCodes(2), lCodes(3), False, Nothing, "", {"en"}).Select(Function(s) s.rescueSheetID).ToArray()
	End Function

	<Fact>
	Public Sub RowsWithTheMostMatchingCodesAreKeptAlsoWhenTheyComeFirst()
		Assert.Equal({"01-023-0050"}, Sheets({13, 22, 31, 41}, {13, 0, 32, 0}))
	End Sub

	<Fact>
	Public Sub RowsRejectedByTheVectorGiveNoSheetAlsoAfterARowWithoutMatch()
		Assert.Equal({"01-023-0050"}, Sheets({14, 0, 0, 0}, {13, 23, 0, 0}, {13, 0, 31, 41}, {0, 22, 31, 41}))
	End Sub

	''' <summary>
	''' A file that the unencrypted open cannot read, as an encrypted one, is opened again with the
	''' password and not taken as an empty database.
	''' </summary>
	<Fact>
	Public Sub FileThatIsNoPlainDatabaseIsNotTakenAsAnEmptyOne()
		Dim lFile As String = Path.Combine(mFolder, "encrypted.db")
		File.WriteAllBytes(lFile, Enumerable.Range(0, 4096).Select(Function(i) CByte(i * 7 Mod 251)).ToArray())
		Assert.ThrowsAny(Of Exception)(Function() New dorsario.Database.ClientDatabase(lFile, New dorsario.DorsarioSettings.LanguageList))
	End Sub
End Class
