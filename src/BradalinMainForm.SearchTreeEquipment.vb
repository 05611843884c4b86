' Fills the cbSonstigeAv1 and cbSonstigeAv2 combo boxes, the two lowest search-tree levels, from
' the zuordnung table, filtered by the selections in every box above them. It also handles
' selection changes, drop-down closing, form activation and the menu items. SuchbaumIndexChanged
' is the shared SelectedIndexChanged handler for all six search-tree boxes: it dispatches by
' sender to a per-level method, then rebuilds mDorsarioDataList and may open a rescue card. The
' flag gFormFocusLost is set on Deactivate and cleared on Activated and when any list closes.
' While it is set, index changes are ignored, and the next fill that finds several entries clears
' it instead of opening the list. When a fill finds a single entry it sets SelectedIndex, which
' raises the shared handler again.
Imports dorsario.Database
Imports dorsario.Entities
Imports dorsario.utility
Imports dorsario.exceptions
Imports dorsario.utility.Util

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

#Region "Private variables"

#End Region

    ' Code related to behavior needed for SonstigeAv1 and SonstigeAV2
    'korrekt auswählen

    Private Sub SuchbaumAuswahlSonstigeAusstattung1(ByVal uHersteller As Object, ByVal uHaupttyp As Object, ByVal uMotorAv As Object, ByVal uKarosserieAv As Object, ByVal uSonstigeAv1 As Object, Optional ByVal supressAutoOpen As Boolean = False)
        writeToLog(logMessageAction.enter, "")

        ' Only uSonstigeAv1 picks the mode; the query itself reads the upper levels from the combo
        ' boxes' current selections. Any value other than sbaCleanAndLock or sbaIncludeAll leaves
        ' the box exactly as it is.
        If uSonstigeAv1 = sbaCleanAndLock Then
            cbSonstigeAv1.Enabled = False
            cbSonstigeAv1.Items.Clear()

        ElseIf uSonstigeAv1 = sbaIncludeAll Then
            Dim query As String = ""

            cbSonstigeAv1.Enabled = True
            cbSonstigeAv1.Items.Clear()

            ' This branch fetches the code-0 entry and looks up its text with codewert equal to
            ' the code itself. ORDER BY langOrder with LIMIT 1 takes the text in the language with
            ' the lowest langOrder.
            If filterRowIncludeAll(2) Then
                query = "select distinct z.sonstigeAv1Code, "
                query &= "(select b1.text " & _
                               " from benennung b1, language l" & _
                               " where b1.benennungsklasse=" & ClientDatabase.benennungsklasseAv & " and b1.langIsoCodeID=l.ID and b1.codewert=sonstigeAv1Code order by l.langOrder asc LIMIT 1 ) " & _
                        "from zuordnung z " & _
                        "where " & _
                              "z.hstCode=" & DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode & " and " & _
                              "z.fzaCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode & " and " & _
                              "z.htCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode & " and " & _
                              "z.motorAvCode=" & DirectCast(cbMotorAv.Items(cbMotorAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.karosserieAvCode=" & DirectCast(cbKarosserieAv.Items(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.sonstigeAv1Code = 0"
                ' The filter is appended to each branch separately, so both halves of the UNION
                ' carry it.
                query &= getUtFilter("and", "z.")
            End If

            'only include rows with sonstigeAv1Code > 0 if there's no avFilter or if filterRow(2) is met
            If mAvFilterList Is Nothing Or filterRow(2) Then
                If Not query = "" Then
                    query &= " union "
                End If
                ' Non-zero codes get their text through the av table, matching the row's fzaCode,
                ' hstCode and avCode to an av.id. UNION, not UNION ALL, also drops duplicate
                ' code/text pairs across the two branches.
                query &= " select distinct z.sonstigeAv1Code, (select b1.text" & _
                             " from benennung b1, language l" & _
                             " where b1.benennungsklasse=" & ClientDatabase.benennungsklasseAv & " and b1.codewert in ( select av.id from av where av.fzaCode=z.fzaCode and av.hstCode=z.hstCode and av.avCode=z.sonstigeAv1Code ) and b1.langIsoCodeID=l.ID order by l.langOrder asc LIMIT 1 ) " & _
                      "from zuordnung z " & _
                      "where " & _
                            "z.hstCode=" & DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode & " and " & _
                            "z.fzaCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode & " and " & _
                            "z.htCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode & " and " & _
                            "z.motorAvCode=" & DirectCast(cbMotorAv.Items(cbMotorAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                            "z.karosserieAvCode=" & DirectCast(cbKarosserieAv.Items(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                            "z.sonstigeAv1Code <> 0"
                query &= getUtFilter("and", "z.")
            End If

            ' Column 0 is the code and column 1 the display text. One item is built per row, so
            ' the item count equals resultDt.Rows.Count below.
            Dim resultDt As DataTable = mClientDatabase.dbReadDataTable(query)
            Dim itemList As New ArrayList
            Dim avText As String = ""
            Dim avTextSet As Boolean = False
            Dim avCode As Integer

            For Each resultRow In resultDt.Rows
                ' The code-0 row is relabelled only when other rows exist too; a lone code-0 row
                ' keeps its database text. If getAllOthersAvText is empty, the row is also kept
                ' unchanged.
                If resultDt.Rows.Count > 1 And resultRow(0) = 0 Then
                    If String.IsNullOrEmpty(mClientDatabase.getAllOthersAvText()) Then
                        itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                    Else
                        avTextSet = True
                        ' This overwrites the text in the in-memory DataTable row. avCode and
                        ' avText are kept for the replacement item that is appended after the
                        ' loop.
                        resultRow(1) = mClientDatabase.getAllOthersAvText()
                        avText = mClientDatabase.getAllOthersAvText()
                        avCode = resultRow(0)
                        itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                    End If
                Else
                    itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                End If
            Next

            If avTextSet = True Then
                ' RemoveAt(0) drops whatever is first, not the code-0 item by search. It only
                ' moves the code-0 entry to the end if the query returned that row first. Example:
                ' rows (0,x), (5,A), (7,B) with getAllOthersAvText "T" give the list A, B, T with code 0.
                itemList.RemoveAt(0)
                itemList.Insert(itemList.Count, New Entities.Ausstattung(avCode, avText))
            End If

            For i As Integer = 0 To itemList.Count - 1
                cbSonstigeAv1.Items.Add(itemList.Item(i))
            Next

            setDropDownWidth(cbSonstigeAv1, 0) 'set dropdown width to maximum string width of all items.

            ' Branching on the row count works because the re-ordering above removes one item and
            ' adds one.
            If resultDt.Rows.Count > 1 Then
                ' A pending focus-lost flag is consumed here instead of dropping the list open;
                ' the next fill with several entries opens it normally.
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else
                    ' Auto-open also needs gAutoOpenListbox, and both GetVehicleDataSemaphor and
                    ' cbNavigationByKey must be False. supressAutoOpen lets a caller refill the
                    ' box without opening it.
                    If Not supressAutoOpen And gAutoOpenListbox = True And GetVehicleDataSemaphor = False And cbNavigationByKey = False Then
                        cbSonstigeAv1.DroppedDown = True
                        cbSonstigeAv1.Focus()
                    End If
                End If

            ElseIf resultDt.Rows.Count = 1 Then
                ' A single entry is selected and locked. Setting SelectedIndex raises
                ' SelectedIndexChanged, and so SuchbaumIndexChanged for this box.
                cbSonstigeAv1.SelectedIndex = 0
                cbSonstigeAv1.Enabled = False
            Else
                ' With no rows the box stays empty and disabled.
                cbSonstigeAv1.Enabled = False
            End If
        End If
        writeToLog(logMessageAction.leave, "")
    End Sub

    ''' <summary>
    ''' Works like the first fill method one level lower, with an added sonstigeAv1Code condition
    ''' taken from cbSonstigeAv1's selection. Every value except sbaCleanAndLock rebuilds the list,
    ''' sbaNoChange included. All five upper boxes need a selected item, since Items(-1) throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub SuchbaumAuswahlSonstigeAusstattung2(ByVal hersteller As Object, ByVal haupttyp As Object, ByVal motor As Object, ByVal karosserie As Object, ByVal sonstigeAusstattung1 As Object, ByVal sonstigeAusstattung2 As Object, Optional ByVal supressAutoOpen As Boolean = False)

        writeToLog(logMessageAction.enter, "")

        If sonstigeAusstattung2 = sbaCleanAndLock Then
            cbSonstigeAv2.Enabled = False
            cbSonstigeAv2.Items.Clear()

        Else
            Dim query As String = ""
            cbSonstigeAv2.Enabled = True
            cbSonstigeAv2.Items.Clear()

            If filterRowIncludeAll(3) Then
                query = "select distinct z.sonstigeAv2Code, "
                query &= "(select b1.text " & _
                               " from benennung b1, language l" & _
                               " where b1.benennungsklasse=" & ClientDatabase.benennungsklasseAv & " and b1.langIsoCodeID=l.ID and b1.codewert=sonstigeAv2Code order by l.langOrder asc LIMIT 1 ) " & _
                        "from zuordnung z " & _
                        "where " & _
                              "z.hstCode=" & DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode & " and " & _
                              "z.fzaCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode & " and " & _
                              "z.htCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode & " and " & _
                              "z.motorAvCode=" & DirectCast(cbMotorAv.Items(cbMotorAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.karosserieAvCode=" & DirectCast(cbKarosserieAv.Items(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.sonstigeAv1Code=" & DirectCast(cbSonstigeAv1.Items(cbSonstigeAv1.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.sonstigeAv2Code = 0"
                query &= getUtFilter("and", "z.")
            End If

            'only include rows with sonstigeAv2Code > 0 if there's no avFilter or if filterRow(3) is met
            If mAvFilterList Is Nothing Or filterRow(3) Then
                If Not query = "" Then
                    query &= " union "
                End If
                query &= " select distinct z.sonstigeAv2Code, (select b1.text" & _
                             " from benennung b1, language l" & _
                             " where b1.benennungsklasse=" & ClientDatabase.benennungsklasseAv & " and b1.codewert in ( select av.id from av where av.fzaCode=z.fzaCode and av.hstCode=z.hstCode and av.avCode=z.sonstigeAv2Code ) and b1.langIsoCodeID=l.ID order by l.langOrder asc LIMIT 1 ) " & _
                        "from zuordnung z " & _
                        "where " & _
                              "z.hstCode=" & DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode & " and " & _
                              "z.fzaCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode & " and " & _
                              "z.htCode=" & DirectCast(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode & " and " & _
                              "z.motorAvCode=" & DirectCast(cbMotorAv.Items(cbMotorAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.karosserieAvCode=" & DirectCast(cbKarosserieAv.Items(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.sonstigeAv1Code=" & DirectCast(cbSonstigeAv1.Items(cbSonstigeAv1.SelectedIndex), Ausstattung).getAvCode & " and " & _
                              "z.sonstigeAv2Code <> 0"
                query &= getUtFilter("and", "z.")
            End If
            Dim resultDt As DataTable = mClientDatabase.dbReadDataTable(query)
            Dim itemList As New ArrayList
            Dim avText As String = ""
            Dim avTextSet As Boolean = False
            Dim avCode As Integer

            For Each resultRow In resultDt.Rows
                If resultDt.Rows.Count > 1 And resultRow(0) = 0 Then
                    If String.IsNullOrEmpty(mClientDatabase.getAllOthersAvText()) Then
                        itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                    Else
                        avTextSet = True
                        resultRow(1) = mClientDatabase.getAllOthersAvText()
                        avText = mClientDatabase.getAllOthersAvText()
                        avCode = resultRow(0)
                        itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                    End If
                Else
                    itemList.Add(New Entities.Ausstattung(resultRow(0), resultRow(1)))
                End If
            Next

            If avTextSet = True Then
                itemList.RemoveAt(0)
                itemList.Insert(itemList.Count, New Entities.Ausstattung(avCode, avText))
            End If

            For i As Integer = 0 To itemList.Count - 1
                cbSonstigeAv2.Items.Add(itemList.Item(i))
            Next

            setDropDownWidth(cbSonstigeAv2, 0) 'set dropdown width to maximum string width of all items.

            If resultDt.Rows.Count > 1 Then
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else
                    If Not supressAutoOpen And gAutoOpenListbox = True And GetVehicleDataSemaphor = False And cbNavigationByKey = False Then
                        cbSonstigeAv2.DroppedDown = True
                        cbSonstigeAv2.Focus()
                    End If
                End If

            ElseIf resultDt.Rows.Count = 1 Then
                ' The single entry is selected here too. In SuchbaumIndexChanged this gives
                ' changedAuswahl 5, which can lead straight to fillRescueCardListAndOpenPdf when
                ' the form is the foreground window.
                cbSonstigeAv2.SelectedIndex = 0
                cbSonstigeAv2.Enabled = False
            Else
                cbSonstigeAv2.Enabled = False
            End If

        End If
        writeToLog(logMessageAction.leave, "")

    End Sub

    ''' <summary>
    ''' Marks the form as inactive; SuchbaumIndexChanged and both fill methods read this flag.
    ''' </summary>
    Private Sub FormDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        writeToLog(logMessageAction.enter, "")
        gFormFocusLost = True
        writeToLog(logMessageAction.leave, "")
    End Sub

    ''' <summary>
    ''' Walks down through nested ContainerControls via ActiveControl to the innermost focused
    ''' control. A control that is not a container is returned unchanged. Nothing as input, or a
    ''' container without an active control, yields Nothing.
    ''' </summary>
    Private Function FindFocussedControlInContainer(ByVal ctr As Control) As Control
        Dim container As ContainerControl = TryCast(ctr, ContainerControl)
        While container IsNot Nothing
            ctr = container.ActiveControl
            container = TryCast(ctr, ContainerControl)
        End While
        Return ctr
    End Function


    Private Sub FormActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        writeToLog(logMessageAction.enter, "")

        ' Cleared first, so index changes made after reactivation are handled again.
        gFormFocusLost = False

        If gAutoOpenListbox Then
            ' Me.ActiveControl can itself be a container, so the search descends to the control
            ' that actually has focus.
            Dim currentControl As Control = FindFocussedControlInContainer(Me.ActiveControl)
            If currentControl Is Nothing Then
                writeToLog(logMessageAction.log, "current control undefined")
            Else
                If TypeOf currentControl Is ComboBox Then
                    Dim currentComboBox As ComboBox = CType(currentControl, ComboBox)
                    ' The pipes around each name and around the tested name stop partial matches.
                    ' For example "cbHaupt" becomes "|cbhaupt|", which is not in the list, while
                    ' "cbMotorAv" matches. Boxes without items are never dropped down.
                    If "|cbHersteller|cbHaupttyp|cbMotorAv|cbKarosserieAv|cbSonstigeAv1|cbSonstigeAv2|".ToLower.Contains("|" + currentComboBox.Name.ToLower + "|") And currentComboBox.Items.Count > 0 Then
                        writeToLog(logMessageAction.log, "Drop combobox control '" & currentComboBox.Name & "' down")
                        currentComboBox.DroppedDown = True
                    Else
                        writeToLog(logMessageAction.log, "DON'T drop combobox control '" & currentComboBox.Name & "' down")
                    End If
                Else
                    writeToLog(logMessageAction.log, "current control '" & currentControl.Name & "' is no combobox")
                End If

            End If
        End If

        writeToLog(logMessageAction.leave, "")
    End Sub

    Private Sub menuItemApplicationExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemApplicationExit.Click
        Application.Exit()
    End Sub

    Private Sub menuItemSelectDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemSelectDatabase.Click
        Try
            ' If no file is chosen, the exception skips the reload, so
            ' InitialRettungsdatenblaetter runs only after a database was selected.
            mSettingsManager.SelectClientDatabase()
            InitialRettungsdatenblaetter(True)
        Catch ex As exceptions.ClientDatabaseNotSelectedException
            'do nothing, since no database file has been selected
        End Try
    End Sub

    Private Sub menuItemAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemAbout.Click
        MsgBox("BellaDor® - BRADALIN" & vbCrLf & vbCrLf & _
               "Version " + Application.ProductVersion _
                & " (Rev. " & "125894M" & ")" & vbCrLf & vbCrLf & copyright, MsgBoxStyle.Information, "BellaDor® - BRADALIN")
    End Sub

    Private Sub cbHersteller_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbHersteller.DropDown
        ' In this file only these two handlers set gCurrentOpenComboBox: 1 for cbHersteller and 2
        ' for cbHaupttyp.
        gCurrentOpenComboBox = 1
    End Sub
    Private Sub cbHaupttyp_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbHaupttyp.DropDown
        gCurrentOpenComboBox = 2
    End Sub

    Private Sub SuchbaumIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSonstigeAv2.SelectedIndexChanged, cbSonstigeAv1.SelectedIndexChanged, cbKarosserieAv.SelectedIndexChanged, cbMotorAv.SelectedIndexChanged, cbHaupttyp.SelectedIndexChanged, cbHersteller.SelectedIndexChanged
        ' sender.Name is read late-bound. changedAuswahl records the level, from 0 for
        ' cbHersteller up to 5 for cbSonstigeAv2, and drives the picture and PDF decisions after
        ' the dispatch.
        writeToLog(logMessageAction.enter, "sender='" & sender.name & "'")

        Dim changedAuswahl As Integer = 0
        ' While the form is inactive, index changes are ignored entirely, including the rebuild of
        ' mDorsarioDataList.
        If gFormFocusLost Then
            Return
        End If

        Try
            ' The list is emptied first so fillDorsarioDataList works only on the current selection,
            ' even when a handler throws.
            mDorsarioDataList.Clear()

            Select Case sender.Name
                Case cbHersteller.Name
                    changedAuswahl = 0
                    hstIndexChanged() ' will invoke recursive index changed calls
                Case cbHaupttyp.Name
                    changedAuswahl = 1
                    htIndexChanged()
                Case cbMotorAv.Name
                    changedAuswahl = 2
                    motorAvIndexChanged()
                Case cbKarosserieAv.Name
                    changedAuswahl = 3
                    karosserieAvIndexChanged()
                Case cbSonstigeAv1.Name
                    changedAuswahl = 4
                    sonstigeAv1IndexChanged()
                Case cbSonstigeAv2.Name
                    changedAuswahl = 5
                    sonstigeAv2IndexChanged()
            End Select
        Catch rex As MissingRescueCardException
            ' A missing rescue card is reported only for the last level with entries. At higher
            ' levels it is swallowed, and the method still continues to fillDorsarioDataList.
            If sender.Name = cbSonstigeAv2.Name And cbSonstigeAv2.Items.Count > 0 Then
                rex.showMessage()
            End If
        End Try

        fillDorsarioDataList()

        ' clear vehicle image picture box display vehicle image on user selection
        If changedAuswahl > 0 Then
            ' Level 0 is left out here because hstIndexChanged already refreshes the picture view
            ' itself.
            VehiclePicturesView(True)
        End If

        ' autofill cbDorsarioID if unambiguous (SonstigeAv1, SonstigeAv2), or
        ' automatically fill and open pdf file if access by item selection
        If (GetForegroundWindow() = Me.Handle And changedAuswahl = 5) Or Not mHsnTsn Is Nothing And mDorsarioDataList.Count = 1 Then
            fillRescueCardListAndOpenPdf()
        Else
            ' With several candidates the id field and the rescue-card items are reset. With no
            ' entries nothing changes here.
            If mDorsarioDataList.Count > 1 Then
                textRescueCardId.Clear()
                enableDisableRescueCardItems(-1)
            End If
        End If

        writeToLog(logMessageAction.leave, "")
    End Sub

    Private Sub SuchbaumListboxClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSonstigeAv2.DropDownClosed, cbSonstigeAv1.DropDownClosed, cbKarosserieAv.DropDownClosed, cbMotorAv.DropDownClosed, cbHaupttyp.DropDownClosed, cbHersteller.DropDownClosed
        ' Closing any list ends keyboard selection and navigation and clears gFormFocusLost. After
        ' that, the next index change is processed and the next fill may auto-open again.
        cbSelectionByKey = False
        cbNavigationByKey = False
        gFormFocusLost = False
    End Sub

    Private Sub hstIndexChanged()
        ' SelectedIndex -1 means cbHersteller has no selection; in that case only its tooltip is
        ' switched off.
        If Not cbHersteller.SelectedIndex = -1 Then
            If Not mHsnTsn Is Nothing Then
                'rebuild htCode filter (if any) to fit new hstCode
                fillHtFilter(Nothing)
            End If
            setToolTipFormSuchbaumCombo(cbHersteller, ttHersteller)
            ' The call passes sbaIncludeAll once and sbaCleanAndLock four times. In the fill
            ' methods shown, sbaCleanAndLock empties and disables a list, so the lower levels
            ' start locked.
            SuchbaumAuswahl(sbaNoChange, sbaNoChange, sbaIncludeAll, sbaCleanAndLock, sbaCleanAndLock, sbaCleanAndLock, sbaCleanAndLock, False)
            ' A single main type is selected while the lists are filled, when its own change is
            ' ignored, so the lists below it are filled here.
            If cbHaupttyp.Items.Count = 1 Then htIndexChanged()
            VehiclePicturesView(True) 'refresh vehicleImage
            Try
                ' The legal-notice list is keyed by the selected hstCode. A missing notice is
                ' shown to the user, but it does not undo the search-tree refresh above.
                fillLegalNoticeList(DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode)
            Catch mlnex As MissingLegalNoticeException
                mlnex.showMessage()
            End Try
        Else
            ttHersteller.Active = False
        End If
    End Sub
End Class
