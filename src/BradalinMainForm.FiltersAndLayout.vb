' Builds the filter sets that narrow vehicle-type queries for the current hsn/tsn pair, formats
' and guards license-number input in a masked text box, handles window layout, scaling and focus
' tracking, detects another running instance for the same user, and deletes leftover update files.
' The filter methods read distinct codes from mClientDatabase into the form fields mHtFilterList,
' mAvFilterList and mUtFilterList. fillAvFilter builds its zuordnung query from mHstFilterList and
' the text returned by getHtFilter and getUtFilter, so it depends on those filters already being
' set. setVehicleLicenceMask switches between the two masks in vehicleLicenseMask, and
' formatVehicleLicense lays text out as 3, 2 and 4 character fields. SetLastControlHandlers hooks
' LostFocus on every child control so _lastFocusedControl stays current, and the click handlers
' use it to reset the caret only on a first click.
Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ServiceModel
Imports System.Text.RegularExpressions
Imports dorsario.Entities
Imports dorsario.utility
Imports dorsario.exceptions
Imports System.IO.IsolatedStorage
Imports System.Drawing.Printing
Imports System.Management

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements System.Windows.Forms.IMessageFilter


    ''' <summary>
    ''' <para>creates hsn/tsn filter for the window queries</para>
    ''' <para>in contrat to fillAvFilter(), the filtered list is restricted to the available hsn/tsn after user selection in hst</para>
    ''' </summary>
    Private Sub fillHtFilter(Optional ByVal uHstCode As String = Nothing)
        ' hsn and tsn have single quotes doubled so they fit inside SQL string literals; the
        ' hstCode values are appended unquoted. The result is the distinct fzaCode/htCode pairs
        ' for the pair.
        Dim lStmt As String = ""
        lStmt = "select distinct utvHsnTsn.fzaCode, utvHsnTsn.htCode from utvHsnTsn " _
        & " WHERE utvHsnTsn.hsn='" & Replace(mHsnTsn.hsn, "'", "''") & "'  " _
        & " AND utvHsnTsn.tsn='" & Replace(mHsnTsn.tsn, "'", "''") & "'"
        ' In VB an empty string compares equal to Nothing, so "" falls through to the list or
        ' combo box just like a missing argument. The precedence is: explicit uHstCode, then
        ' mHstFilterList, then the selected manufacturer; with none of them the query has no
        ' hstCode restriction.
        If uHstCode = Nothing Then
            If (mHstFilterList IsNot Nothing) Then
                lStmt = lStmt & "   AND utvHsnTsn.hstCode in (" & String.Join(", ", utility.TimerSettings.getStringArray(mHstFilterList)) & ")"
            Else
                If cbHersteller.SelectedIndex > -1 Then
                    ' The selected item must be an Entities.Hersteller, or the cast throws.
                    lStmt = lStmt & "   AND utvHsnTsn.hstCode = " & (CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller)).getHstCode()
                End If
            End If
        Else
            lStmt = lStmt & "   AND utvHsnTsn.hstCode = " & uHstCode
        End If

        Dim lDtbl As DataTable = mClientDatabase.dbReadDataTable(lStmt)
        ' The list is replaced rather than merged on each call. Column 0 (fzaCode) and column 1
        ' (htCode) become a Haupttyp with an empty third value; no rows leave an empty list.
        mHtFilterList = New Entities.HtFilterList()
        For Each lRow In lDtbl.Rows
            mHtFilterList.add(New Haupttyp(lRow(0), lRow(1), ""))
        Next

    End Sub

    ''' <summary>
    ''' Füllt den AV-Filter.
    ''' </summary>
    Private Sub fillAvFilter()
        Dim lStmt As String = ""
        ' Each zuordnung row gives the four Av codes and lfnr, narrowed by the manufacturer list
        ' and the Ht/Ut clauses.
        lStmt = "select distinct motorAvCode, karosserieAvCode, sonstigeAv1Code, sonstigeAv2Code, lfnr from zuordnung z"
        lStmt = lStmt & " where z.hstCode in (" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & ")"
        lStmt = lStmt & getHtFilter("and", "z.")
        lStmt = lStmt & getUtFilter("and", "z.")
        Dim lDtblZuordnung As DataTable = mClientDatabase.dbReadDataTable(lStmt)

        '
        ' Erzuegen der Zuordnungszeilen...
        '
        Dim lZuordnungsrow() As ZuordnungsRow = New ZuordnungsRow(lDtblZuordnung.Rows.Count - 1) {}
        Dim n As Integer = 0
        For Each lRow As Object In lDtblZuordnung.Rows
            lZuordnungsrow(n) = New ZuordnungsRow(lRow)
            n = n + 1
        Next

        '
        ' Erzeugen der Avs...
        '
        lStmt = "select distinct utvAv.avVector from utvAv, utvHsnTsn where utvHsnTsn.hsn='" & Replace(mHsnTsn.hsn, "'", "''") & "'" _
        & "   and utvHsnTsn.tsn='" & Replace(mHsnTsn.tsn, "'", "''") & "'" _
        & "   and utvHsnTsn.fzaCode = utvAv.fzaCode" _
        & "   and utvHsnTsn.hstCode = utvAv.hstCode" _
        & "   and utvHsnTsn.htCode  = utvAv.htCode" _
        & "   and utvHsnTsn.utCode  = utvAv.utCode" _
        & "   and utvHsnTsn.utvCode = utvAv.utvCode;"

        Dim lDtbl As DataTable = mClientDatabase.dbReadDataTable(lStmt)
        ' Without any vector the caller has to handle manual selection; mAvFilterList is not
        ' rebuilt on this path and keeps its previous value.
        If (lDtbl.Rows.Count = 0) Then
            Throw New ManualSelectionRequiredException()
        End If
        Dim lAvVectorList(lDtbl.Rows.Count - 1) As AvVector

        n = 0
        For Each lRow As Object In lDtbl.Rows
            lAvVectorList(n) = New AvVector(lRow(0))
            n = n + 1
        Next


        Dim lAvVector As AvVector
        Dim lAv As AvItem
        ' Every item of every vector is located in the zuordnung rows to fill the per-position
        ' filter lists.
        mAvFilterList = New AvFilterList()
        For n = 0 To lAvVectorList.Length - 1
            lAvVector = lAvVectorList(n)
            For i = 0 To lAvVector.Length - 1
                lAv = lAvVector.getValue(i)

                ' find Av Code
                Dim lAvIndex As Integer = 0
                ' Position 0 is tried first, then position 1 (the loop runs while lAvIndex <= 1),
                ' so slots 2 and 3 of AvCodeList are never searched. Rows are scanned in order and
                ' the first match wins: it is marked Selected, its code goes into AvRowFilterList
                ' at that position and the row index goes into lAv.AvRow. Example: code 17 missing
                ' at position 0 in every row but present at position 1 in row 3 gives AvRow = 3
                ' and 17 in AvRowFilterList(1). A code found nowhere adds nothing.
                Do
                    Dim m As Integer = 0
                    For m = 0 To lZuordnungsrow.Length - 1
                        Dim lZnr As ZuordnungsRow = lZuordnungsrow(m)
                        If lZnr.AvCodeList(lAvIndex).AvCode = lAv.AvCode Then
                            lZnr.AvCodeList(lAvIndex).Selected = True
                            mAvFilterList.AvRowFilterList(lAvIndex).Add(lAv.AvCode)
                            lAv.AvRow = m
                            Exit For
                        End If
                    Next
                    ' A match at position 0 stops the search before position 1 is tried.
                    If lAv.AvRow > -1 Then
                        Exit Do
                    End If
                    lAvIndex += 1
                Loop While (lAvIndex <= 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Ermitteln der zulässigen Hersteller für vorhandene BRADALIN-Daten.
    ''' </summary>
    Private Function getHstListFromHsnTsn(uHsnTsn As HsnTsn) As HashSet(Of Integer)
        ' Delegates fully to the client database; the set holds the distinct hstCode values for
        ' the pair.
        Return mClientDatabase.getDistinctHstFromHstForHsnTsn(uHsnTsn)
    End Function

    ''' <summary>
    ''' Erzeugt den Utility-Filter:
    ''' <ul>
    ''' <li>Ist der Utility-Filter leer, dann gibt es in der Zuordnung keine Einschränkung auf Utility.</li>
    ''' <li>Ist der Utility-Filter gefüllt, in erhält die Anweisung eine entsprechende Zusatzabfrage</li>
    ''' </ul>
    ''' </summary>
    Private Sub fillUtFilter(uHsnTsn As HsnTsn)


        Dim lStmt As String = ""

        ' Reset first, so if the query throws, the field is left as Nothing instead of keeping the
        ' previous pair's codes.
        mUtFilterList = Nothing


        Dim lAvCodeListM As New HashSet(Of Integer)()
        Dim lAvCodeListK As New HashSet(Of Integer)()
        Dim lAvCodeListS As New HashSet(Of Integer)()

        ' Distinct utCode values of utvAv rows that belong to the hsn/tsn and also have a
        ' zuordnung row with the same fzaCode, hstCode, htCode and utCode.
        lStmt = lStmt & "select distinct utvAv.utCode" _
           & "  from utvAv, utvHsnTsn, zuordnung z" _
           & " where utvHsnTsn.fzaCode = utvAv.fzaCode" _
           & " and utvHsnTsn.hstCode = utvAv.hstCode" _
           & " and utvHsnTsn.htCode = utvAv.htCode" _
           & " and utvHsnTsn.utCode = utvAv.utCode" _
           & " and utvHsnTsn.utvCode = utvAv.utvCode" _
           & " and z.fzaCode = utvAv.fzaCode " _
           & " and z.hstCode = utvAv.hstCode " _
           & " and z.htCode = utvAv.htCode " _
           & " and z.utCode = utvAv.utCode "
        lStmt = lStmt & " and utvHsnTsn.hsn = '" & Replace(uHsnTsn.hsn, "'", "''") & "'"
        lStmt = lStmt & " and utvHsnTsn.tsn = '" & Replace(uHsnTsn.tsn, "'", "''") & "'"

        Dim lDtbl As DataTable = mClientDatabase.dbReadDataTable(lStmt)
        mUtFilterList = New HashSet(Of Integer)()
        If lDtbl.Rows.Count > 0 Then
            For Each lRow In lDtbl.Rows
                mUtFilterList.Add(lRow(0))
            Next
        Else
            ' The string converts implicitly to the Integer 0. After a successful read the set is
            ' therefore never empty; it holds the single value 0 when nothing matched.
            mUtFilterList.Add("0")
        End If

    End Sub


    ''' <summary>
    ''' The window is looked up by its exact title; when it is not found, only the enter and leave
    ''' log entries are written.
    ''' </summary>
    Public Sub avoidMousePointer()
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim formHandle As IntPtr
        formHandle = FindWindow(Nothing, "BellaDor® - BRADALIN")
        If formHandle <> IntPtr.Zero Then
            SetCapture(formHandle)
            SetForegroundWindow(formHandle)
            Me.Focus()
            If cbHersteller.Enabled And cbHersteller.Items.Count > 0 Then
                ' The list is opened at a height of 1 and closed with ESC, so it does not visibly
                ' unfold; the original height is then restored. The list stays open afterwards
                ' only when the auto-open menu item is checked.
                Dim height = cbHersteller.DropDownHeight
                cbHersteller.DropDownHeight = 1
                SetForegroundWindow(formHandle)
                cbHersteller.DroppedDown = True
                ' SendWait blocks until the ESC key has been processed, so the height is restored
                ' after the list has closed.
                SendKeys.SendWait("{ESC}")
                cbHersteller.DropDownHeight = height
                If menuItemAutoOpenListbox.Checked And Not cbHersteller.IsDisposed Then
                    Util.writeToLog(Util.logMessageAction.LOG, "Drop down cbHersterller")
                    cbHersteller.DroppedDown = True
                End If
            Else
                SendKeys.SendWait("{ESC}")
            End If
        End If
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub

    Private Sub menuItemProxySettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemProxySettings.Click
        ' The dialog gets the settings manager and the application settings, and it is shown
        ' modally.
        Dim lFormProxyConfiguration As New FormProxyConfiguration(mSettingsManager)
        lFormProxyConfiguration.mApplicationSettings = mApplicationSettings
        lFormProxyConfiguration.ShowDialog()
    End Sub

    Private Sub StartDeltaUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemDeltaUpdate.Click
        ' doUpdate receives True for the delta menu item and False for the full one.
        doUpdate(True)
    End Sub

    Private Sub StartFullUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemFullUpdate.Click
        doUpdate(False)
    End Sub

    Private Function formatVehicleLicense(ByVal uLicenseNumber As String) As String
        Dim lPre As String = ""
        Dim lPost As String = ""
        Dim lNumbers As String = ""

        Dim lLicenseNumberSplit() As String
        Dim lLicenseNumber As String = uLicenseNumber
        ' Bug in der MaskedEditBox ist nicht an zu gehen:
        ' so werden alle Leerzeichen nach der Mask auf "_" gesetzt. Den
        ' String splitten, sollte das Problem lösen.
        lLicenseNumber = Regex.Replace(uLicenseNumber, "\s+", " ").Trim()
        lLicenseNumberSplit = lLicenseNumber.Split(" ")
        lPre = lLicenseNumberSplit(0).PadRight(3, " ")
        If lLicenseNumberSplit.Length = 2 Then
            lNumbers = lLicenseNumberSplit(1)
        ElseIf lLicenseNumberSplit.Length = 3 Then
            lPost = lLicenseNumberSplit(1)
            lNumbers = lLicenseNumberSplit(2)
        End If
        ' When both trailing parts are digits, they are joined and redistributed so the last four
        ' digits fill the number field. Example: "12" and "345" give "12345", padded to " 12345",
        ' so lPost is " 1" and lNumbers is "2345".
        If IsNumeric(lPost) Then
            If IsNumeric(lNumbers) Then
                lNumbers = lPost & lNumbers
                lNumbers = lNumbers.PadLeft(6, " ")
                lPost = lNumbers.Substring(0, 2)
                lNumbers = lNumbers.Substring(2, 4)
            Else
                lPost = lPost.PadRight(2, " ")
            End If
        Else
            lPost = lPost.PadRight(2, " ")

        End If
        lNumbers = lNumbers.PadLeft(4, " ")

        ' The box receives the 11-character layout, 3+1+2+1+4 with single spaces at positions 3
        ' and 6, while the return value is the same fields without separators.
        Me.tbVehicleLicenceNumber.Text = lPre & " " & lPost & " " & lNumbers
        Return lPre & lPost & lNumbers
    End Function

    Private Sub cbLicenseNumberAutoFormat_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbLicenseNumberAutoFormat.CheckedChanged
        ' The mask switches immediately, but the choice is saved only once a settings manager
        ' exists.
        setVehicleLicenceMask(Me.cbLicenseNumberAutoFormat.Checked)
        If Not mSettingsManager Is Nothing Then
            Dim lUserConfig As DorsarioSettings.UserConfiguration = mSettingsManager.getUserConfiguration()
            lUserConfig.licenseNumberAutoFormat = Me.cbLicenseNumberAutoFormat.Checked()
            saveUserConfiguration(lUserConfig)
        End If
    End Sub

    Private Sub setVehicleLicenceMask(ByVal uAutoFormat As Boolean)
        Dim lLicenseNumber As String = ""
        Dim lLicenseNumberArray As String()
        If uAutoFormat Then

            Me.tbVehicleLicenceNumber.Mask = vehicleLicenseMask(0)
            lLicenseNumber = Me.tbVehicleLicenceNumber.Text.PadRight(11, " ")
            ' Positions 3 and 6 are skipped, because in the 11-character layout they hold the
            ' separators; padding to 11 keeps Substring in range for shorter text.
            lLicenseNumber = lLicenseNumber.Substring(0, 3) & lLicenseNumber.Substring(4, 2) & lLicenseNumber.Substring(7, 4)
            If Not lLicenseNumber Is Nothing Then
                ' Text made only of dashes and blanks is not reformatted.
                If lLicenseNumber.Replace("-", "").Trim() <> "" Then
                    formatVehicleLicense(lLicenseNumber)
                End If
            End If
        Else
            ' Here text moves to the second mask as the 9-character form without separators. With
            ' three or more words, a numeric middle field is right-aligned and a text one
            ' left-aligned; with two words the second is right-aligned over six characters.
            ' Example: "M AB 1234" becomes "M  AB1234".
            lLicenseNumber = Regex.Replace(Me.tbVehicleLicenceNumber.Text, "\s+", " ")
            lLicenseNumberArray = lLicenseNumber.Split(" ")
            If lLicenseNumberArray.Length > 0 Then
                lLicenseNumber = lLicenseNumberArray(0).PadRight(3, " ")
                If lLicenseNumberArray.Length > 2 Then
                    If IsNumeric(lLicenseNumberArray(1)) Then
                        lLicenseNumber = lLicenseNumber & lLicenseNumberArray(1).PadLeft(2, " ")
                    Else
                        lLicenseNumber = lLicenseNumber & lLicenseNumberArray(1).PadRight(2, " ")
                    End If
                    lLicenseNumber = lLicenseNumber & lLicenseNumberArray(2).PadLeft(4, " ")
                ElseIf lLicenseNumberArray.Length > 1 Then
                    lLicenseNumber = lLicenseNumber & lLicenseNumberArray(1).PadLeft(6, " ")
                End If
            End If
            Me.tbVehicleLicenceNumber.Mask = vehicleLicenseMask(1)
            Me.tbVehicleLicenceNumber.Text = lLicenseNumber
        End If

    End Sub

    Private Sub saveUserConfiguration(ByVal uUserConfiguration As dorsario.DorsarioSettings.UserConfiguration)
        ' The user configuration is stored through the settings manager by adding it or replacing
        ' the existing one.
        mSettingsManager.addOrReplaceUserConfiguration(uUserConfiguration)
    End Sub

    Private Sub handleLicenseNumberSpace(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbVehicleLicenceNumber.KeyPress
        ' Without auto-format, every key, space included, passes through unchanged.
        If Not cbLicenseNumberAutoFormat.Checked Then
            e.Handled = False
        Else
            ' Space in the first field (caret before 4) jumps to the end of the letters, or to
            ' Home when the field is blank. Space at caret 4 or 5 jumps to position 6, the
            ' separator before the number field. In both cases the space itself is swallowed;
            ' elsewhere it is typed normally.
            If Me.tbVehicleLicenceNumber.SelectionStart < 4 Then
                If e.KeyChar = " " Then
                    If Me.tbVehicleLicenceNumber.Text.Substring(0, 3).Trim().Length > 0 Then
                        Me.tbVehicleLicenceNumber.SelectionStart = 3
                    Else
                        SendKeys.Send("{HOME}")
                    End If
                    e.Handled = True
                End If
            Else
                If Me.tbVehicleLicenceNumber.SelectionStart < 6 And e.KeyChar = " " Then
                    Me.tbVehicleLicenceNumber.SelectionStart = 6
                    e.Handled = True
                Else
                    e.Handled = False
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mono's MaskedTextBox types a character without raising KeyPress, and a space at a separator
    ''' goes into the next field; there the space is handled on its key. A space at a separator stays
    ''' out, as Windows' box takes it as that separator.
    ''' </summary>
    Private Sub handleLicenseNumberSpaceKey(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tbVehicleLicenceNumber.KeyDown
        ' Only on the Mono runtime and only for the space key; on other runtimes KeyPress alone
        ' handles the space.
        If e.KeyCode <> Keys.Space OrElse Type.GetType("Mono.Runtime") Is Nothing Then Return
        Dim lKeyPress As New System.Windows.Forms.KeyPressEventArgs(" "c)
        handleLicenseNumberSpace(sender, lKeyPress)
        ' The keystroke is dropped when the shared handler consumed it or, with auto-format on,
        ' when the caret sits on a mask literal rather than an edit position.
        e.SuppressKeyPress = lKeyPress.Handled OrElse (cbLicenseNumberAutoFormat.Checked AndAlso Not tbVehicleLicenceNumber.MaskedTextProvider.IsEditPosition(tbVehicleLicenceNumber.SelectionStart))
    End Sub

    Public Sub setDropDownWidth(ByVal uComboBox As System.Windows.Forms.ComboBox, Optional uComboBoxWidth As Integer = 0)
        ' Each item is measured by its trimmed text in the combo's own font. Items must be
        ' Entities.cbItem, or the cast throws.
        Dim g As Graphics = Me.CreateGraphics()

        Dim lMaxWidth As Integer = 0
        Dim lWidth As Integer = uComboBox.Width
        Dim lFont As Font = uComboBox.Font
        For Each item In uComboBox.Items
            lWidth = g.MeasureString(CType(item, Entities.cbItem).ToString.Trim(), lFont).ToSize().Width()
            If lWidth > lMaxWidth Then lMaxWidth = lWidth
        Next
        If uComboBoxWidth > 0 Then uComboBox.Width = uComboBoxWidth
        ' The list is never narrower than the box. Example: box width 200 and widest item 260 give
        ' 260; widest item 150 gives 200.
        uComboBox.DropDownWidth = Math.Max(uComboBox.Width + 0, lMaxWidth)
        g.Dispose()
    End Sub

    Private Sub setToolTipFormSuchbaumCombo(ByVal uComboBox As System.Windows.Forms.ComboBox, ByVal uToolTip As System.Windows.Forms.ToolTip)
        ' Needs a selection: with SelectedIndex -1, Items(-1) throws.
        uToolTip.SetToolTip(uComboBox, uComboBox.Items(uComboBox.SelectedIndex).ToString())
        uToolTip.Active = True
    End Sub

    Private Sub setMinimumPanelSize()
        Me.MinimumSize = New Size(725, 561)
        Me.PerformLayout()
        Me.AutoSize = False

    End Sub

    ''' <summary>
    ''' Initialisierung aller Komponenten entsprechend der gegebenen Ausmaße des MainForms.
    ''' </summary>
    Private Sub SplitterMovedByMouseEnd(sender As Object, e As System.EventArgs) Handles SplitContainerTop.SplitterMoved
        ' Moving the splitter resizes the manual-selection combos to the new width of the left
        ' panel.
        layoutManualVehicleSelection()
    End Sub

    Private Sub layoutManualVehicleSelection()
        Dim lWidth As Integer
        ' The space from the manufacturer combo's left edge to the splitter, less its right margin
        ' and padding and a 10-pixel gap. Example: splitter at 400, combo at 12, margin 3, padding
        ' 0 gives 375. All six combos receive this same width, measured from cbHersteller's
        ' position.
        lWidth = SplitContainerTop.SplitterRectangle.Location.X - cbHersteller.Location.X - cbHersteller.Margin.Right - cbHersteller.Padding.Right - 10
        setDropDownWidth(cbHersteller, lWidth)
        setDropDownWidth(Me.cbHaupttyp, lWidth)
        setDropDownWidth(Me.cbMotorAv, lWidth)
        setDropDownWidth(Me.cbKarosserieAv, lWidth)
        setDropDownWidth(Me.cbSonstigeAv1, lWidth)
        setDropDownWidth(Me.cbSonstigeAv2, lWidth)
    End Sub

    Private Sub clickTbLicenseNumber(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbVehicleLicenceNumber.Click
        ' Focus and caret are reset only when the box was not the last focused control, so later
        ' clicks leave the caret where the user clicked.
        If controlFirstTimeClicked(Me.tbVehicleLicenceNumber) Then
            Me.tbVehicleLicenceNumber.Focus()
            Me.tbVehicleLicenceNumber.SelectionStart = 0
            _lastFocusedControl = Me.tbVehicleLicenceNumber
        End If
    End Sub

    Private Sub clickTbRescueCardId(sender As Object, e As System.EventArgs) Handles textRescueCardId.Click
        If controlFirstTimeClicked(Me.textRescueCardId) Then
            Me.textRescueCardId.Focus()
            Me.textRescueCardId.SelectionStart = 0
            _lastFocusedControl = Me.textRescueCardId
        End If
    End Sub


    ''' <summary>
    ''' Controls are compared by Name, not by reference. With nothing recorded yet, every click
    ''' counts as a first one.
    ''' </summary>
    Private Function controlFirstTimeClicked(ByVal uControl As Control) As Boolean
        controlFirstTimeClicked = True
        If Not _lastFocusedControl Is Nothing Then
            If _lastFocusedControl.Name = uControl.Name Then
                controlFirstTimeClicked = False
            End If
        End If
    End Function

    Private Function isAlreadyStarted() As Boolean
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim lRunningProcessPath As String
        Dim lProcessFullPath As String
        isAlreadyStarted = False
        Dim lProcesses As Process()
        Dim lProcessOwner As String
        Dim lProcessId As String
        Dim selfProcessId As String
        Dim lSelfProcessName As String
        Dim otherInstanceIndex As Integer

        lSelfProcessName = Process.GetCurrentProcess.ProcessName
        selfProcessId = Util.GetProcessId(Process.GetCurrentProcess)
        Util.writeToLog(Util.logMessageAction.LOG, "current process [name/id]=[" & lSelfProcessName & "/" & selfProcessId & "]")

        ' ... check running processes and check if the owner is one of the already logged in users.
        If lSelfProcessName.EndsWith("vshost") Then
            isAlreadyStarted = False
        Else
            lProcesses = System.Diagnostics.Process.GetProcessesByName(lSelfProcessName)
            ' Mono names another instance after its runtime (mono-sgen), not after the program:
            ' there the instances are the runtime's processes that run this program's file.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' On Mono, the list is replaced by the mono-sgen processes whose executable path
                ' equals this assembly's file.
                lProcesses = Process.GetProcessesByName("mono-sgen").Where(Function(p) Util.GetProcessExecutablePath(p) = GetType(BradalinMainForm).Assembly.Location).ToArray()
            End If
            otherInstanceIndex = -1
            Dim processIndex As Integer = 0
            Util.writeToLog(Util.logMessageAction.LOG, "number of processes=" & lProcesses.Length)
            If lProcesses.Length > 0 Then
                Try
                    For processIndex = 0 To lProcesses.Length - 1
                        lProcessOwner = Util.GetProcessOwner(lProcesses(processIndex))
                        lProcessFullPath = Util.GetProcessExecutablePath(lProcesses(processIndex))
                        lProcessId = Util.GetProcessId(lProcesses(processIndex))
                        Util.writeToLog(Util.logMessageAction.LOG, "current process name/process path / process id/process user/current user=[" & lSelfProcessName & "/" & lProcessFullPath & "/" & lProcessId & "/" & lProcessOwner & "/" & SystemInformation.UserName & "]")
                        ' Processes whose owner or path cannot be read are ignored.
                        If lProcessOwner Is Nothing Or lProcessFullPath Is Nothing Then
                            Continue For
                        End If
                        If otherInstanceIndex = -1 Then
                            ' Only the first match is kept: an .exe path, a different process id,
                            ' an owner that contains the current user name ignoring case (so a
                            ' domain-qualified owner also matches), and no vshost.exe path.
                            If lProcessFullPath.ToLower().EndsWith(".exe") And selfProcessId <> lProcessId And lProcessOwner.ToLower().Contains(SystemInformation.UserName.ToLower()) And Not (lProcessFullPath.ToLower().EndsWith("vshost.exe")) Then
                                otherInstanceIndex = processIndex
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            If otherInstanceIndex > -1 Then
                isAlreadyStarted = True
                Dim lMsgBoxResult As MsgBoxResult = MsgBox(My.Resources.BradalinResource.application_instance_running)
                ' gAutoOpenListbox is held at False while the other window is restored and brought
                ' forward, then set back to its earlier value.
                Dim lAutoOpen As Boolean = CBool(gAutoOpenListbox)
                gAutoOpenListbox = False
                Try
                    ' A minimized window is restored, any other one shown normally. When switching
                    ' fails, a second message appears, and the function still returns True.
                    If IsIconic(lProcesses(otherInstanceIndex).MainWindowHandle()) Then
                        ShowWindow(lProcesses(otherInstanceIndex).MainWindowHandle(), SHOW_WINDOW.SW_RESTORE)
                    Else
                        ShowWindow(lProcesses(otherInstanceIndex).MainWindowHandle(), SHOW_WINDOW.SW_SHOWNORMAL)
                    End If

                    SetForegroundWindow(lProcesses(otherInstanceIndex).MainWindowHandle())

                Catch ex As Exception
                    lMsgBoxResult = MsgBox(My.Resources.BradalinResource.application_instance_switch_failed)
                End Try
                gAutoOpenListbox = lAutoOpen
            End If
        End If

        Util.writeToLog(Util.logMessageAction.LEAVE, "isAlreadyStarted=" & CStr(isAlreadyStarted))
        Return isAlreadyStarted
    End Function


    Private Sub SetLastControlHandlers()

        ' Holen aller Kontrollkomponenten.
        ' GetChilds sammelt die Kontroll-Objekte.
        ' Füge für jedes Objekt einen Handler für Lost-Focus hinzu,
        ' damit sich die Anwendung merkt, welchen Focus sie zuletzt hatte.
        _controlList = New List(Of Control)
        GetChilds(Me)
        Dim c As Control
        For Each c In _controlList
            Util.writeToLog(Util.logMessageAction.LOG, "Add control handler for control '" & c.GetType.FullName & "/" & c.Name & "'")
            AddHandler c.LostFocus, AddressOf SetLastControl
        Next
    End Sub

    ''' <summary>
    ''' Rekursiv alle Kindkomponenten des angegebenen Container-Controls 
    ''' in `_controllist` sammeln.
    ''' </summary>
    Public Sub GetChilds(ByVal container As System.Windows.Forms.Control)
        Dim c As Control
        For Each c In container.Controls
            _controlList.Add(c)
            ' Depth-first: a container is added before its children.
            If c.HasChildren Then GetChilds(c)
        Next
    End Sub

    Private Sub SetLastControl(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When no focused control is found, the field becomes Nothing, so the next click on any
        ' box counts as a first click.
        _lastFocusedControl = FindFocussedControlInContainer(sender)
        If Not _lastFocusedControl Is Nothing Then
            Util.writeToLog(Util.logMessageAction.LOG, "Set last control to '" & _lastFocusedControl.Name & "'")
        End If
    End Sub

    Private Sub menuItemScaleUp_Click(sender As Object, e As System.EventArgs) Handles menuItemScaleUp.Click
        ' The scale level changes before the fonts are rescaled, because scaleAppWindows reads the
        ' new level to enable or disable the menu items. One step up followed by one step down
        ' multiplies the font by 1.05 and then by 1/1.05.
        mSettingsManager.changeScaleLevel(DorsarioSettings.ScaleChangeType.INCREASE)
        scaleAppWindows(1.05)
        saveUserConfiguration(mSettingsManager.getUserConfiguration())
    End Sub

    Private Sub menuItemScaleDown_Click(sender As Object, e As System.EventArgs) Handles menuItemScaleDown.Click
        mSettingsManager.changeScaleLevel(DorsarioSettings.ScaleChangeType.DECREASE)
        saveUserConfiguration(mSettingsManager.getUserConfiguration())
        scaleAppWindows(1 / 1.05)
    End Sub

    Public Sub scaleAppWindows(uScaleFactor As Double)
        Dim lSizeF As New SizeF(uScaleFactor, uScaleFactor)
        ' The form font is multiplied, so repeated steps compound: two steps up give 1.05 × 1.05 =
        ' 1.1025 times the size.
        Me.Font = New Font(Me.Font.Name, Me.Font.Size * uScaleFactor)
        ' Scale up stays enabled only while the level is below 10, scale down only while it is
        ' above -10.
        Me.menuItemScaleUp.Enabled = mSettingsManager.getUserConfiguration().appScale.scaleLevel < 10
        Me.menuItemScaleDown.Enabled = mSettingsManager.getUserConfiguration().appScale.scaleLevel > -10
        Me.mDorsarioMainForm.Scale(lSizeF)
        ' These controls take their font from the settings manager's scaled font for the form and
        ' control name, keeping their current style, not from the factor.
        scaleFormControlFont(Me.textRescueCardId, uScaleFactor)
        scaleFormControlFont(Me.cbVehicleLicenceNumberCountryCode, uScaleFactor)
        scaleFormControlFont(Me.tbVehicleLicenceNumber, uScaleFactor)
        scaleFormControlFont(Me.cbRescuecardFileList, uScaleFactor)
        scaleFormControlFont(Me.cbLegalNoticeFileList, uScaleFactor)
        scaleFormControlFont(Me.menuMain, uScaleFactor)
        scaleToolStripComboBox(Me.menuCbRescuCardPdfLanguages, uScaleFactor)
        scaleToolStripComboBox(Me.menuCbPictureZoom, uScaleFactor)
        scaleToolStripComboBox(Me.menuCbApplicationLanguage, uScaleFactor)

        Me.mDorsarioMainForm.InitLayout()
        Me.mDorsarioMainForm.PerformLayout()

        ' Runs after the layout pass so the minimum uses the already scaled positions.
        setPanel1MinWidth()

        Me.mDorsarioMainForm.Refresh()
    End Sub

    Private Sub setPanel1MinWidth()
        ' The larger of the reset button's right edge plus its right padding and the group box's
        ' right edge. Example: button at 300, width 80, padding 3 gives 383; group box at 10,
        ' width 350 gives 360, so the minimum is 383.
        Me.SplitContainerTop.Panel1MinSize = Math.Max(Me.btnResetManualSelection.Location.X + Me.btnResetManualSelection.Size.Width + Me.btnResetManualSelection.Padding.Right, _
                                                      Me.gbKbaVehicleIdentification.Location.X + Me.gbKbaVehicleIdentification.Size.Width)
    End Sub

    Private Sub scaleFormControlFont(uControl As Control, uScaleFactor As Double)
        uControl.Font = mSettingsManager.getScaledFontForControl(Me.mDorsarioMainForm.Name, uControl.Name, uControl.Font.Style)
    End Sub

    Private Sub scaleToolStripComboBox(uControl As ToolStripComboBox, uScaleFactor As Double)
        uControl.Font = mSettingsManager.getScaledFontForControl(Me.mDorsarioMainForm.Name, uControl.Name, uControl.Font.Style)
    End Sub

    Private Sub menuCbApplicationLanguage_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles menuCbApplicationLanguage.SelectedIndexChanged
        menuSettings.HideDropDown()

        ' Index -1 occurs when the selection is cleared, and nothing is applied then.
        If menuCbApplicationLanguage.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim lBradalinCultureInfo As BradalinCultureInfo = menuCbApplicationLanguage.Items(menuCbApplicationLanguage.SelectedIndex)
        applyApplicationLanguage(mSettingsManager, lBradalinCultureInfo.getCultureString)

    End Sub

    Private Sub ResizeForm(sender As Object, e As System.EventArgs) Handles Me.Resize
        Me.tableStatusBar.PerformLayout()
        Me.tableStatusBar.Refresh()
        Me.PerformLayout()
        Me.Refresh()

    End Sub

    Private Sub OnApplicationExit()
        ' When the settings manager reports a patch file, it is started as a separate process;
        ' failures are ignored.
        If mSettingsManager.getPatchFile() IsNot Nothing Then
            Try

                Process.Start(mSettingsManager.getPatchFile().FullName())
            Catch
            End Try

        End If
    End Sub

    Private Sub cleanDataToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles cleanDataToolStripMenuItem.Click

        ' Defaults to "de"; otherwise it is the part of the selected culture string before the
        ' first dash, e.g. "fr" from "fr-FR".
        Dim lLanguage As String = "de"

        If menuCbApplicationLanguage.SelectedIndex > -1 Then
            Dim lBradalinCultureInfo As BradalinCultureInfo = menuCbApplicationLanguage.Items(menuCbApplicationLanguage.SelectedIndex)
            lLanguage = lBradalinCultureInfo.getCultureString.Split("-")(0)
        End If
        Dim lClientDataDir As String = mSettingsManager.getSettings.clientSettings.dataDir
        Dim lClientPdfDir As String = System.IO.Path.Combine(mSettingsManager.getSettings.clientSettings.dataDir, "pdf")
        Dim lClientImageDir As String = System.IO.Path.Combine(mSettingsManager.getSettings.clientSettings.dataDir, "image")
        Dim lUpdatePdfDir As String = System.IO.Path.Combine(mSettingsManager.getSettings.clientSettings.updateDir, "data", "pdf")
        Dim lUpdateImageDir As String = System.IO.Path.Combine(mSettingsManager.getSettings.clientSettings.updateDir, "data", "image")
        Dim lUpdateDir As String = System.IO.Path.Combine(mSettingsManager.getSettings.clientSettings.updateDir, "data")

        ' Six directories: the data directory with its pdf and image folders, and the update
        ' directory's data folder with its pdf and image folders.
        Dim directoryList As New List(Of String)
        directoryList.Add(lClientDataDir)
        directoryList.Add(lClientPdfDir)
        directoryList.Add(lClientImageDir)
        directoryList.Add(lUpdatePdfDir)
        directoryList.Add(lUpdateImageDir)
        directoryList.Add(lUpdateDir)

        cleanData(directoryList, lLanguage)
    End Sub


    Private Sub cleanData(directoryList As List(Of String), languageSelected As String)
        Dim cleanDataSuccessList As New List(Of Integer)
        Dim cleanDataSuccess As Boolean = False
        Dim extensions As New List(Of String)
        extensions.Add("*.old")
        extensions.Add("*.new")
        extensions.Add("*.fail")

        ' Both messages are read in the chosen language before anything is deleted.
        Dim lCleanDataErrorText As String = mClientDatabase.getCleanDataErrorText(languageSelected)
        Dim lCleanDataSuccessText As String = mClientDatabase.getCleanDataSuccessText(languageSelected)

        ' Six directories times three patterns give 18 failure counts.
        For Each directoryToClean In directoryList
            For Each extension4Clean In extensions
                cleanDataSuccessList.Add(cleanUnNecessaryFiles(directoryToClean, extension4Clean))
            Next

        Next
        ' Success only when every count is zero; the first nonzero count sets failure and stops
        ' the check.
        For Each cleanDataSucessValue In cleanDataSuccessList
            If cleanDataSucessValue > 0 Then
                cleanDataSuccess = False
                Exit For
            End If
            cleanDataSuccess = True
        Next

        If cleanDataSuccess Then
            MessageBox.Show(lCleanDataSuccessText)
        Else
            MessageBox.Show(lCleanDataErrorText)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the files matching uPattern in uDirectory and returns how many of them could not be
    ''' deleted. A directory that does not exist has nothing to clean.
    ''' </summary>
    Private Function cleanUnNecessaryFiles(ByVal uDirectory As String, ByVal uPattern As String) As Integer
        Dim lFailed As Integer = 0
        If Not System.IO.Directory.Exists(uDirectory) Then
            Return 0
        End If
        For Each lFile As String In System.IO.Directory.GetFiles(uDirectory, uPattern)
            Try
                System.IO.File.Delete(lFile)
            Catch ex As Exception
                lFailed += 1
            End Try
        Next
        Return lFailed
    End Function

    ''' <summary>
    ''' Asks the user in the main window whether a client service request may be answered. It is
    ''' called on the service's thread, so the question runs on the window's thread.
    ''' </summary>
    Public Function ShowUserConfirmationDialog(ByVal clientLanguage As String) As Boolean
        If InvokeRequired Then
            ' Invoke re-enters this function on the window's thread and blocks until it returns;
            ' the boxed result is converted back with CBool.
            Return CBool(Invoke(New Func(Of String, Boolean)(AddressOf ShowUserConfirmationDialog), clientLanguage))
        End If
        Dim lQuestion As String = mClientDatabase.GetNotificationText(clientLanguage, "ClientServiceQuestion")
        Dim lTitle As String = mClientDatabase.GetNotificationText(clientLanguage, "ClientServiceTitle")
        ' Only Yes yields True; closing the box or choosing No yields False.
        Return MessageBox.Show(Me, lQuestion, lTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

End Class
