' Drives the form's manual vehicle selection and the documents that follow from it. A change in a
' selection box refills the lower levels through SuchbaumAuswahl, and a reset clears filters,
' lists and boxes back to the first level. The entries in mDorsarioDataList are turned into one
' composed preview picture and into rescue card and legal notice PDF lists, found by zero-padded
' codes in mRescueCardFolder. The entry in the configured language is preselected, and a rescue
' card can open at once when auto open is on. The lists, mVehicleBitmapDictionary and the combo
' boxes are shared form state, and menu handlers store their choices through mSettingsManager.
Imports dorsario.exceptions
Imports dorsario.database
Imports dorsario.Entities
Imports dorsario.DorsarioSettings
Imports dorsario.utility
Imports System.IO

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#Region "eventHandlers"
#Region "formEventHandlers"
#Region "formEventHandlers SuchbaumAuswahl"
    ''' <summary>
    ''' Cascade for cbHaupttyp. The SuchbaumAuswahl calls follow one pattern: slots above the
    ''' changed level get sbaNoChange, the next slot gets sbaIncludeAll and every later slot gets
    ''' sbaCleanAndLock. Each time the freshly filled box holds exactly one item, the call is
    ''' repeated one slot further, so a chain of single choices opens down to cbSonstigeAv1 without
    ''' user input.
    ''' </summary>
    Private Sub htIndexChanged()
        ' A cleared selection only switches the tool tip off; the lower levels keep their
        ' contents.
        If cbHaupttyp.SelectedIndex = -1 Then
            Me.ttHaupttyp.Active = False
        Else
            Me.setToolTipFormSuchbaumCombo(cbHaupttyp, ttHaupttyp)
            Me.SuchbaumAuswahl(sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaIncludeAll,
                               sbaCleanAndLock,
                               sbaCleanAndLock,
                               sbaCleanAndLock,
                               False)

            ' Only a box with exactly one entry moves the cascade on; with zero or several entries
            ' it stops here and waits for the user.
            If cbMotorAv.Items.Count = 1 Then
                Me.SuchbaumAuswahl(sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaIncludeAll,
                                   sbaCleanAndLock,
                                   sbaCleanAndLock,
                                   False)

                If cbKarosserieAv.Items.Count = 1 Then
                    Me.SuchbaumAuswahl(sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaIncludeAll,
                                       sbaCleanAndLock,
                                       False)
                    If cbSonstigeAv1.Items.Count = 1 Then
                        Me.SuchbaumAuswahl(sbaNoChange,
                                           sbaNoChange,
                                           sbaNoChange,
                                           sbaNoChange,
                                           sbaNoChange,
                                           sbaNoChange,
                                           sbaIncludeAll,
                                           False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same cascade one level lower: the fifth slot is refilled, and the cascade goes on through
    ''' cbKarosserieAv and cbSonstigeAv1 while each holds a single item.
    ''' </summary>
    Private Sub motorAvIndexChanged()
        If cbMotorAv.SelectedIndex = -1 Then
            Me.ttMotorAv.Active = False
        Else
            Me.setToolTipFormSuchbaumCombo(cbMotorAv, ttMotorAv)
            Me.SuchbaumAuswahl(sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaIncludeAll,
                               sbaCleanAndLock,
                               sbaCleanAndLock,
                               False)

            If cbKarosserieAv.Items.Count = 1 Then
                Me.SuchbaumAuswahl(sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaIncludeAll,
                                   sbaCleanAndLock,
                                   False)
                If cbSonstigeAv1.Items.Count = 1 Then
                    Me.SuchbaumAuswahl(sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaNoChange,
                                       sbaIncludeAll,
                                       False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the sixth slot and, if cbSonstigeAv1 then has a single item, the seventh.
    ''' </summary>
    Private Sub karosserieAvIndexChanged()
        If cbKarosserieAv.SelectedIndex = -1 Then
            Me.ttKarosserieAv.Active = False
        Else
            Me.setToolTipFormSuchbaumCombo(cbKarosserieAv, ttKarosserieAv)
            Me.SuchbaumAuswahl(sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaIncludeAll,
                               sbaCleanAndLock,
                               False)

            If cbSonstigeAv1.Items.Count = 1 Then
                Me.SuchbaumAuswahl(sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaNoChange,
                                   sbaIncludeAll,
                                   False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Last cascading level: only the seventh slot is refilled and no box is checked afterwards.
    ''' </summary>
    Private Sub sonstigeAv1IndexChanged()
        If cbSonstigeAv1.SelectedIndex = -1 Then
            Me.ttSonstigeAv1.Active = False
        Else
            Me.setToolTipFormSuchbaumCombo(cbSonstigeAv1, ttSonstigeAv1)
            Me.SuchbaumAuswahl(sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaNoChange,
                               sbaIncludeAll,
                               False)
        End If
    End Sub

    ''' <summary>
    ''' cbSonstigeAv2 triggers no SuchbaumAuswahl call; a change only updates or disables its tool
    ''' tip.
    ''' </summary>
    Private Sub sonstigeAv2IndexChanged()
        If cbSonstigeAv2.SelectedIndex = -1 Then
            Me.ttSonstigeAv2.Active = False
        Else
            Me.setToolTipFormSuchbaumCombo(cbSonstigeAv2, ttSonstigeAv2)
        End If
    End Sub

#End Region
#End Region
#End Region
#End Region
#Region "eventHandlers"
#Region "formEventHandlers"
#Region "formEventHandlers SuchbaumAuswahl"
    ''' <summary>
    ''' Passes True for every flag, the same as the defaults, so every filter list, the rescue card
    ''' id and the Kba vehicle information are reset.
    ''' </summary>
    Private Sub btnResetManualSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetManualSelection.Click
        Me.ResetSuchbaumauswahlFilter(True, True, True, True, True, True)
    End Sub

    ''' <summary>
    ''' A True flag drops that filter list by setting it to Nothing, while a False flag keeps it for
    ''' the next selection run. SuchbaumAuswahlSemaphor is cleared before initialize runs its own
    ''' SuchbaumAuswahl call.
    ''' </summary>
    Private Sub ResetSuchbaumauswahlFilter(Optional ByVal uResetKbaVehicleInformation As Boolean = True, Optional ByVal uResetHstFilter As Boolean = True, Optional ByVal uResetRescueCardId As Boolean = True, Optional ByVal uResetHtFilter As Boolean = True, Optional ByVal uResetUtFilter As Boolean = True, Optional ByVal uResetAvFilter As Boolean = True)
        If uResetHstFilter Then mHstFilterList = Nothing
        If uResetHtFilter Then mHtFilterList = Nothing
        If uResetUtFilter Then mUtFilterList = Nothing
        If uResetAvFilter Then mAvFilterList = Nothing
        If uResetRescueCardId Then Me.textRescueCardId.Clear()
        SuchbaumAuswahlSemaphor = False
        Me.initialize(uResetKbaVehicleInformation)
        ' Set after initialize; only the value 1 makes the open paths use the extended PDF call,
        ' so 0 means a plain open.
        Me.fuelCategoryValue = 0
    End Sub

    ''' <summary>
    ''' Returns the form to its first selection level. The data lists are emptied before
    ''' VehiclePicturesView runs, so the picture comes out empty and both PDF lists are disabled.
    ''' </summary>
    Private Sub initialize(Optional ByVal uResetKbaVehicleInformation As Boolean = True)
        mHsnTsn = Nothing
        resetRescuCardIdItems()
        ' Only the second slot is refilled; slots three to seven are cleared and locked, so every
        ' box below the first level starts empty.
        Me.SuchbaumAuswahl(sbaNoChange,
                           sbaIncludeAll,
                           sbaCleanAndLock,
                           sbaCleanAndLock,
                           sbaCleanAndLock,
                           sbaCleanAndLock,
                           sbaCleanAndLock,
                           False)
        ' mDorsarioDataList was emptied just above, so this yields a blank picture whichever
        ' branch VehiclePicturesView takes.
        Me.VehiclePicturesView(True)
        ' -1 clears and disables both PDF combo boxes and their open buttons.
        Me.enableDisableLegalNoticeItems(-1)
        Me.enableDisableRescueCardItems(-1)

        ' The tool tips stay off until a box handler calls setToolTipFormSuchbaumCombo again.
        Me.ttHersteller.Active = False
        Me.ttHaupttyp.Active = False
        Me.ttMotorAv.Active = False
        Me.ttKarosserieAv.Active = False
        Me.ttSonstigeAv1.Active = False
        Me.ttSonstigeAv2.Active = False

        ' With False, the Kba vehicle information shown before survives the reset.
        If uResetKbaVehicleInformation Then resetKbaVehicleInformation()

        setPanel1MinWidth()
        layoutManualVehicleSelection()
    End Sub
#End Region
#End Region
#Region "VehicleImagesFunctions"
#Region "ResetVehicleImages"
    ''' <summary>
    ''' Empties the id text box and the lists of matched vehicle data, rescue card files and legal
    ''' notice files; the combo boxes are reset separately through the enableDisable methods.
    ''' </summary>
    Private Sub resetRescuCardIdItems()
        Me.textRescueCardId.Clear()
        mDorsarioDataList.Clear()
        mRescueCardList.Clear()
        mLegalNoticeList.Clear()

    End Sub

#End Region
#Region "NewVehicleImages"
    ''' <summary>
    ''' Composes the vehicle preview. One preview file per data entry and mViewOrder entry is
    ''' loaded, and the images are laid out one row per lfnr on a single bitmap shown in
    ''' VehicleImagesPictureBox. With uLoadFiles False, the bitmaps and rectangles kept in
    ''' mVehicleBitmapDictionary from the last load are drawn again.
    ''' </summary>
    Private Sub VehiclePicturesView(Optional ByVal uLoadFiles As Boolean = True)
        utility.Util.writeToLog(utility.Util.logMessageAction.ENTER, "[uLoadFiles/mDorsarioDataList.Count]" & uLoadFiles & "/" & mDorsarioDataList.Count)
        Dim dorsarioData As dorsarioData
        Dim hfnr As String
        Dim vehicleList As New List(Of Object)
        ' Start size of the canvas; because these are locals, a redraw without reload always uses
        ' 250 by 250, whatever size the last load computed.
        Dim vehiclePictureWidth As Integer = 250
        Dim vehiclePictureHeight As Integer = 250
        Dim myImagePosX As Integer = 0
        Dim vehiclePictureGraphics As Graphics
        Dim vehiclePicturedSkalierungX As Double
        Dim vehiclePicturedSkalierungY As Double
        Dim viewOrder As String
        Dim pictureFileNames As List(Of String)
        Dim myImagePosY As Integer
        Dim lastLfnr As String
        Dim destRectangle As Rectangle

        Dim lPreviousPicture As Image = VehicleImagesPictureBox.Image
        ' If the selection is not complete, only an empty 250 by 250 bitmap is shown and
        ' mVehicleBitmapDictionary is left as it is.
        If Me.SuchbaumAuswahlIsCompleteForVehiclePictures() Then

            If uLoadFiles Then
                pictureFileNames = New List(Of String)
                For dorsarioDataListEntries As Integer = 0 To mDorsarioDataList.Count - 1
                    dorsarioData = mDorsarioDataList(dorsarioDataListEntries)
                    ' Codes are zero padded to fixed widths and joined by mFileFieldSeparatorChar:
                    ' fza 1, hst 42 and lfnr 7 give 01, 042 and 0007. Names are ordered by data
                    ' entry, then by mViewOrder, which fixes the order in which rows and columns
                    ' fill below.
                    hfnr = dorsarioData.getFzaCode.PadLeft(2, "0"c) & mFileFieldSeparatorChar & _
                        dorsarioData.getHstCode.PadLeft(3, "0"c) & mFileFieldSeparatorChar & _
                        dorsarioData.getLfnr.PadLeft(4, "0"c)

                    For viewOrderIndex As Integer = 0 To mViewOrder.Count - 1
                        pictureFileNames.Add(hfnr + mFileFieldSeparatorChar + mViewOrder.Item(viewOrderIndex) + Me.vehiclePicturesPreviewExtension)
                    Next
                Next

                viewOrder = ""
                myImagePosX = 0
                ' vehiclePicturedSkalierung acts as a percentage: images are drawn at Width / 100
                ' * vehiclePicturedSkalierung, while columns step by 3.1 times it and rows by 1.9
                ' times it. With 50, a 400 by 300 image is drawn 200 by 150, columns start 155
                ' apart and rows 95 apart.
                vehiclePicturedSkalierungX = 3.1 * vehiclePicturedSkalierung
                myImagePosY = 0
                vehiclePicturedSkalierungY = 1.9 * vehiclePicturedSkalierung
                ' Blanks the visible box right away, before the files are loaded.
                Using lPictureBoxGraphics As Graphics = VehicleImagesPictureBox.CreateGraphics()
                    lPictureBoxGraphics.Clear(Color.White)
                End Using
                ' The bitmaps of the last load are released, and with them their files.
                For Each lOldImage As Bitmap In mVehicleBitmapDictionary.Keys
                    lOldImage.Dispose()
                Next
                mVehicleBitmapDictionary = New Dictionary(Of Bitmap, Rectangle)
                lastLfnr = Nothing
                Dim vehicleImagingSearchSplit() As String
                Dim vehicleImagingSearchPicturePath As String
                Dim vehicleImage As Bitmap
                For vehicleImagingSearchIndex As Integer = 0 To pictureFileNames.Count - 1
                    vehicleImagingSearchPicturePath = System.IO.Path.Combine(vehiclePicturesFolder, pictureFileNames.Item(vehicleImagingSearchIndex))
                    utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "Picture File: '" & vehicleImagingSearchPicturePath & "'")
                    Try
                        ' Missing files are skipped and leave lastLfnr unchanged, so they leave no
                        ' gap in the row.
                        If File.Exists(vehicleImagingSearchPicturePath) Then
                            vehicleImage = New Bitmap(vehicleImagingSearchPicturePath)
                            ' Field 2 of the split name is the padded lfnr. Rows break on this
                            ' field alone, so consecutive files of entries with the same lfnr
                            ' share one row.
                            vehicleImagingSearchSplit = pictureFileNames.Item(vehicleImagingSearchIndex).Split(CChar(mFileFieldSeparatorChar))
                            If lastLfnr = vehicleImagingSearchSplit.GetValue(2) Then
                                ' Same lfnr: next column, and the canvas widens when the scaled
                                ' image would reach past its right edge.
                                myImagePosX = myImagePosX + vehiclePicturedSkalierungX
                                If vehiclePictureWidth < (myImagePosX + vehicleImage.Width / 100 * vehiclePicturedSkalierung) Then
                                    vehiclePictureWidth = myImagePosX + vehicleImage.Width / 100 * vehiclePicturedSkalierung
                                End If
                            Else
                                myImagePosX = 0
                                ' The very first image sets the width; the height keeps its 250
                                ' until a second row starts.
                                If lastLfnr Is Nothing Then
                                    vehiclePictureWidth = myImagePosX + vehicleImage.Width / 100 * vehiclePicturedSkalierung
                                Else
                                    ' A new row moves down one step and sets the height to that
                                    ' row's top plus the scaled image height; later rows do not
                                    ' change the width.
                                    myImagePosY = myImagePosY + vehiclePicturedSkalierungY
                                    vehiclePictureHeight = myImagePosY + vehicleImage.Height / 100 * vehiclePicturedSkalierung
                                End If
                                lastLfnr = CStr(vehicleImagingSearchSplit.GetValue(2))
                            End If
                            ' Stored per bitmap, so a redraw with uLoadFiles False reuses the same
                            ' rectangles.
                            destRectangle = New Rectangle(myImagePosX, myImagePosY, CInt(vehicleImage.Width / 100 * vehiclePicturedSkalierung), CInt(vehicleImage.Height / 100 * vehiclePicturedSkalierung))

                            mVehicleBitmapDictionary.Add(vehicleImage, destRectangle)
                        End If

                    Catch ex As Exception
                        ' A file that fails to load is reported with its full exception text, and
                        ' the loop goes on with the next name.
                        MsgBox(ex.ToString)
                    End Try
                Next
            End If
            ' The bitmaps are drawn in dictionary key order onto the field vehiclePicture, and the
            ' picture box is resized to the canvas.
            vehiclePicture = New Bitmap(vehiclePictureWidth, vehiclePictureHeight)

            vehiclePictureGraphics = Graphics.FromImage(vehiclePicture)
            vehiclePictureGraphics.Clear(Color.White)
            For Each vehicleImage As Bitmap In mVehicleBitmapDictionary.Keys
                vehiclePictureGraphics.DrawImage(vehicleImage, mVehicleBitmapDictionary.Item(vehicleImage))
            Next
            vehiclePictureGraphics.Dispose()
            VehicleImagesPictureBox.Image = vehiclePicture
            VehicleImagesPictureBox.Size = New Size(vehiclePictureWidth, vehiclePictureHeight)
        Else
            vehiclePicture = New Bitmap(vehiclePictureWidth, vehiclePictureHeight)
            VehicleImagesPictureBox.Image = vehiclePicture
        End If
        ' The picture drawn before is released once the box shows the new one.
        If lPreviousPicture IsNot Nothing Then lPreviousPicture.Dispose()

        VehicleImagePanel.AutoScroll = True

        utility.Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Takes the manufacturer from cbHersteller; without a selection it returns False and leaves
    ''' the legal notice items untouched.
    ''' </summary>
    Private Function fillLegalNoticeList() As Boolean
        If Me.cbHersteller.SelectedIndex > -1 Then
            Return Me.fillLegalNoticeList(DirectCast(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode())
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Refills cbLegalNoticeFileList with the legal notice PDFs for one manufacturer code; for hst
    ''' 42 the search pattern is *-042-0000. The box is cleared first, so earlier entries never mix
    ''' in.
    ''' </summary>
    Private Function fillLegalNoticeList(ByVal uHstCode As String) As Boolean
        utility.Util.writeToLog(utility.Util.logMessageAction.ENTER, "[hstCode/showMessage]=[" & uHstCode & "]")

        Me.cbLegalNoticeFileList.Items.Clear()

        Me.mLegalNoticeList = utility.Util.getPdfFileList(mRescueCardFolder, "*-" & uHstCode.PadLeft(3, "0"c) & "-0000")

        Dim hersteller As Entities.Hersteller
        Dim selectedIndex As Integer = -1
        Dim herstellerName As String = ""
        ' The name is used only in the exception text; if no box item has that code, it stays
        ' empty.
        For cbHerstellerEntries As Integer = 0 To Me.cbHersteller.Items.Count - 1
            hersteller = CType(Me.cbHersteller.Items.Item(cbHerstellerEntries), Entities.Hersteller)
            If hersteller.getHstCode = uHstCode Then
                herstellerName = " '" & hersteller.ToString & "'"
                Exit For
            End If
        Next

        ' The combo is cleared and disabled before the exception leaves, so no stale entries stay
        ' selectable.
        If Me.mLegalNoticeList.Count = 0 Then
            Me.enableDisableLegalNoticeItems(-1)
            Throw New MissingLegalNoticeException(herstellerName)
        End If

        ' Defaults to the first file when no language matches.
        selectedIndex = 0

        For legalNoticeListEntries As Integer = 0 To Me.mLegalNoticeList.Count - 1

            Me.mLegalNotice = New Entities.pdfFile(Me.mLegalNoticeList.Item(legalNoticeListEntries).getLanguageCode, Me.mLegalNoticeList.Item(legalNoticeListEntries).getFilename)
            Me.cbLegalNoticeFileList.Items.Add(Me.mLegalNotice)

            ' Case-insensitive match on the configured language; if several files match, the last
            ' one wins. mLegalNotice ends as the last listed file, not always the selected one.
            If mLegalNotice.getLanguageCode.ToLower = mSettingsManager.getUserConfiguration.rescuecardLanguagePriority.ToLower Then
                selectedIndex = legalNoticeListEntries
            End If
        Next

        Me.enableDisableLegalNoticeItems(selectedIndex)

        utility.Util.writeToLog(utility.Util.logMessageAction.LEAVE, "[hstCode/showMessage]=[" & uHstCode & "]")
        ' After a fill, the selected index lies inside the non-empty list, so this is True; an
        ' empty result leaves by exception instead.
        Return (Not Me.cbLegalNoticeFileList.SelectedIndex = -1)
    End Function

    ''' <summary>
    ''' Works only when the selection has narrowed to exactly one data entry; zero or several
    ''' entries clear the id and the rescue card items. Exceptions from the overload reach the
    ''' caller.
    ''' </summary>
    Private Function fillRescueCardListAndOpenPdf() As Boolean
        utility.Util.writeToLog(utility.Util.logMessageAction.ENTER, "mDorsarioDataList.count=" & mDorsarioDataList.Count)
        If mDorsarioDataList.Count = 1 Then
            ' Clears the combo first, because the overload appends items without clearing.
            Me.enableDisableRescueCardItems(-1)
            If Me.fillRescueCardListAndOpenPdf(mDorsarioDataList(0).getFzaCode, mDorsarioDataList(0).getHstCode, mDorsarioDataList(0).getLfnr) Then
                ' The id text is written only after the list was found and filled.
                textRescueCardId_SetText(mDorsarioDataList(0).getFzaCode, mDorsarioDataList(0).getHstCode, mDorsarioDataList(0).getLfnr)
                Return True
            Else
                Return False
            End If
        Else
            Me.textRescueCardId.Clear()
            Me.enableDisableRescueCardItems(-1)
            Return False
        End If
    End Function


#End Region
#Region "Methods"
    ''' <summary>
    ''' Lists the rescue cards for one vehicle id, preselects the card in the configured language
    ''' and may open it at once. Items are appended to cbRescuecardFileList, so the caller must
    ''' empty it beforehand.
    ''' </summary>
    Private Function fillRescueCardListAndOpenPdf(ByVal uFzaCode As String, ByVal uHstCode As String, ByVal uLfnr As String) As Boolean
        Dim languageMatched As Boolean = False
        Dim selectedIndex As Integer

        ' Blank id parts are rejected before any search, and the rescue card items are cleared and
        ' disabled first.
        If uFzaCode.Trim = "" Or uHstCode.Trim = "" Or uLfnr.Trim = "" Then
            Me.enableDisableRescueCardItems(-1)
            Throw New InvalidRescueCardIdException("fzaCode=" & uFzaCode & "/hstCode=" & uHstCode & "/lfnr=" & uLfnr)
        End If

        selectedIndex = -1


        ' For fza 1, hst 42 and lfnr 7, the search pattern is *-01-042-0007.
        Me.mRescueCardList = utility.Util.getPdfFileList(mRescueCardFolder, "*-" & _
            uFzaCode.PadLeft(2, "0"c) & "-" & _
            uHstCode.PadLeft(3, "0"c) & "-" & _
            uLfnr.PadLeft(4, "0"c))


        ' Unlike the blank check, this path resets no items; the parameterless overload has
        ' already cleared them.
        If Me.mRescueCardList.Count = 0 Then
            Throw New MissingRescueCardException("fzaCode=" & uFzaCode & "/hstCode=" & uHstCode & "/lfnr=" & uLfnr)
        End If

        ' The first card is the default selection when no language matches; in that case nothing
        ' opens automatically.
        selectedIndex = 0

        For rescueCardListEntries As Integer = 0 To Me.mRescueCardList.Count - 1

            Me.mRescueCard = New Entities.pdfFile(mRescueCardList.Item(rescueCardListEntries).getLanguageCode, mRescueCardList.Item(rescueCardListEntries).getFilename)
            Me.cbRescuecardFileList.Items.Add(Me.mRescueCard)

            If mRescueCard.getLanguageCode = mSettingsManager.getUserConfiguration.rescuecardLanguagePriority.ToLower Then
                selectedIndex = rescueCardListEntries
                languageMatched = True
            End If
        Next


        ' Auto open needs all four conditions: a card in the configured language, no key
        ' navigation flag, auto open switched on and a focused form. Otherwise the list is only
        ' filled, and the user opens a card with btnRescueCardOpen.
        If (languageMatched And Not cbNavigationByKey) And _
            gAutoOpenRescueCard = True And _
            Not gFormFocusLost Then

            Dim pdfFileLanguage As String
            Me.mRescueCard = CType(Me.cbRescuecardFileList.Items.Item(selectedIndex), pdfFile)

            pdfFileLanguage = Me.mRescueCard.getLanguageCode
            ' fuelCategoryValue 1 selects the extended OpenPdfFile call with warning text, labels,
            ' password and vehicle data from mClientDatabase; any other value opens the plain
            ' file. The second gAutoOpenRescueCard test is always true inside this branch.
            If Me.fuelCategoryValue = 1 And _
                gAutoOpenRescueCard = True Then
                Dim warningText As String = Me.mClientDatabase.getWarningText(pdfFileLanguage)
                ' vehicleLabels holds the labels for the PDF language. Me.vehicleList, which is
                ' also passed, is the form field.
                Dim vehicleLabels As ArrayList = Me.mClientDatabase.getvehicleLabels(pdfFileLanguage)
                Dim additionalTextDe As String = Me.mClientDatabase.getadditionalTextDe
                Dim additionalTextEn As String = Me.mClientDatabase.getadditionalTextEn
                Dim pdfPassword As String = Me.mClientDatabase.getPdfPassword

                textRescueCardId.Focus()
                ' This reads mDorsarioDataList(0), so this branch needs at least one data entry.
                textRescueCardId_SetText(mDorsarioDataList(0).getFzaCode, mDorsarioDataList(0).getHstCode, mDorsarioDataList(0).getLfnr)

                utility.Util.OpenPdfFile("Rettungsdatenblatt", Me.mRescueCard.getFilename, Me.fuelCategoryValue, warningText, pdfPassword, Me.vehicleList, Me.rescueCardIdVal, Me.licencePlateNumber, vehicleLabels, additionalTextDe, additionalTextEn)
            Else
                textRescueCardId.Focus()
                utility.Util.OpenPdfFile("Rettungsdatenblatt", Me.mRescueCard.getFilename)
            End If
        End If
        ' The selection is set after any opening; with cards present the index is 0 or the matched
        ' one, so the result is True.
        Me.enableDisableRescueCardItems(selectedIndex)
        Return (Not Me.cbRescuecardFileList.SelectedIndex = -1)
    End Function

    ''' <summary>
    ''' Opens the selected card with the same fuelCategoryValue split as the auto-open path.
    ''' Exceptions inside the Try are wrapped in UnknownException and shown.
    ''' </summary>
    Private Sub btnRescueCardOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRescueCardOpen.Click
        Dim filename As String = CStr(Me.cbRescuecardFileList.SelectedItem.getFilename)
        Dim pdfFileLanguage As String = CStr(Me.cbRescuecardFileList.SelectedItem.getLanguageCode())
        Dim warningText As String

        Try
            ' A file removed after the list was filled gives an information message instead of an
            ' error.
            If File.Exists(filename) Then
                If Me.fuelCategoryValue = 1 Then
                    warningText = Me.mClientDatabase.getWarningText(pdfFileLanguage)
                    Dim vehicleLabels As ArrayList = Me.mClientDatabase.getvehicleLabels(pdfFileLanguage)
                    Dim additionalTextDe As String = Me.mClientDatabase.getadditionalTextDe
                    Dim additionalTextEn As String = Me.mClientDatabase.getadditionalTextEn
                    Dim pdfPassword As String = Me.mClientDatabase.getPdfPassword
                    utility.Util.OpenPdfFile("Rettungsdatenblatt", filename, Me.fuelCategoryValue, warningText, pdfPassword, Me.vehicleList, Me.rescueCardIdVal, Me.licencePlateNumber, vehicleLabels, additionalTextDe, additionalTextEn)
                Else
                    utility.Util.OpenPdfFile("Rettungsdatenblatt", filename)
                End If
            Else
                MsgBox(My.Resources.BradalinResource.rescue_card_not_found_message, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Dim throwEx As dorsario.exceptions.UnknownException = New UnknownException(ex.ToString)
            throwEx.showMessage(MsgBoxStyle.Exclamation, False)
        End Try
    End Sub

#End Region
#Region "eventHandlers"
#Region "formEventHandlers"
#Region "formEventHandlers Findings"

    ''' <summary>
    ''' SelectedIndex is set before the -1 branch clears the items, so any other value must lie
    ''' inside the current items. -1 empties and disables the combo and button; any other value
    ''' enables both.
    ''' </summary>
    Private Sub enableDisableLegalNoticeItems(ByVal uIndex As Integer)
        Me.cbLegalNoticeFileList.SelectedIndex = uIndex
        If uIndex = -1 Then
            Me.cbLegalNoticeFileList.Items.Clear()
            Me.cbLegalNoticeFileList.Enabled = False
            Me.btnLegalNotice.Enabled = False
        Else
            Me.cbLegalNoticeFileList.Enabled = True
            Me.btnLegalNotice.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the rescue card combo and btnRescueCardOpen; both fill methods finish through
    ''' this call.
    ''' </summary>
    Private Sub enableDisableRescueCardItems(ByVal uIndex As Integer)
        Me.cbRescuecardFileList.SelectedIndex = uIndex
        If uIndex = -1 Then
            Me.cbRescuecardFileList.Items.Clear()
            Me.cbRescuecardFileList.Enabled = False
            Me.btnRescueCardOpen.Enabled = False
        Else
            Me.cbRescuecardFileList.Enabled = True
            Me.btnRescueCardOpen.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected legal notice under the legal_notices resource title; a missing file gives
    ''' an information message, and any other exception shows its full text.
    ''' </summary>
    Private Sub btnLegalNotice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegalNotice.Click
        Dim filename As String = CStr(Me.cbLegalNoticeFileList.SelectedItem.getFilename)
        Try
            If File.Exists(filename) Then
                utility.Util.OpenPdfFile(My.Resources.BradalinResource.legal_notices, filename)
            Else
                MsgBox(My.Resources.BradalinResource.missing_manufacturer_legal_notice, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen language as the new priority and persists it, then refills both lists so
    ''' selection and auto open follow the new language at once.
    ''' </summary>
    Private Sub menuCbRescuCardPdfLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuCbRescuCardPdfLanguages.SelectedIndexChanged
        If menuCbRescuCardPdfLanguages.SelectedIndex > -1 Then
            Dim userConfig As UserConfiguration = mSettingsManager.getUserConfiguration
            userConfig.rescuecardLanguagePriority = CStr(menuCbRescuCardPdfLanguages.Items.Item(menuCbRescuCardPdfLanguages.SelectedIndex))
            mSettingsManager.addOrReplaceUserConfiguration(userConfig)

            Try
                ' A maker without legal notice still gets its rescue card list refilled below.
                ' Other exceptions from either call are not caught here.
                fillLegalNoticeList()
            Catch mlne As MissingLegalNoticeException

            End Try
            fillRescueCardListAndOpenPdf()
        End If
        ' The settings menu closes after any change, including one that clears the selection.
        Me.menuSettings.HideDropDown()
    End Sub


#Region "Settings in MenuItemSettings"
    ''' <summary>
    ''' The dialog is modal; items that depend on the settings are refreshed after it closes.
    ''' </summary>
    Private Sub menuItemCustomerData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemCustomerData.Click
        Dim frm As New FormDatCustomerSettings(mSettingsManager, New utility.clsComputerInfo)

        frm.ShowDialog()

        Me.enableDisableRightDependendItems(mSettingsManager)
    End Sub

    ''' <summary>
    ''' Toggle: an unchecked item becomes checked and the reverse. The global flag, the menu check
    ''' and the stored configuration all receive the same value.
    ''' </summary>
    Private Sub menuAutoOpenListbox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menuItemAutoOpenListbox.Click
        Dim checktState As Boolean = False
        If menuItemAutoOpenListbox.Checked = False Then
            checktState = True
        End If
        gAutoOpenListbox = checktState
        menuItemAutoOpenListbox.Checked = checktState
        Dim config As UserConfiguration = mSettingsManager.getUserConfiguration
        config.listboxAutoOpen = checktState
        mSettingsManager.addOrReplaceUserConfiguration(config)
    End Sub

    ''' <summary>
    ''' Same toggle for gAutoOpenRescueCard, which fillRescueCardListAndOpenPdf reads before opening
    ''' a card by itself.
    ''' </summary>
    Private Sub menuAutoOpenRescueCard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menuItemAutoOpenRescueCard.Click
        Dim checktState As Boolean = False
        If menuItemAutoOpenRescueCard.Checked = False Then
            checktState = True
        End If
        gAutoOpenRescueCard = checktState
        menuItemAutoOpenRescueCard.Checked = checktState
        Dim config As UserConfiguration = mSettingsManager.getUserConfiguration
        config.rescuecardAutoOpen = checktState
        mSettingsManager.addOrReplaceUserConfiguration(config)
    End Sub
#End Region
#End Region
#End Region

#Region "Methods"
#Region "App Code"

    ''' <summary>
    ''' Plain concatenation with a backslash: program dir C:\App and name s.xml give C:\App\s.xml,
    ''' and a trailing backslash on getProgramDir would appear twice.
    ''' </summary>
    Private Function getDorsarioSettingsFileName() As String
        Return mApplicationSettings.getProgramDir & "\" & Me.dorsarioSettingsFilename
    End Function

#End Region
#End Region
#End Region
End Class
