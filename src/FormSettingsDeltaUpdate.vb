''' <summary>
''' Dialog for the automatic update schedule. Values go to the settings manager only when OK is
''' pressed; Cancel writes nothing.
''' </summary>
Public Class FormSettingsDeltaUpdate
    ''' <summary>
    ''' Must be set before the form loads, because Load fills the update type list from it.
    ''' </summary>
    Public mApplicationSettings As dorsario.utility.ApplicationSettings
    Private mUpdateTypes As Dictionary(Of String, String)
    ''' <summary>
    ''' Stays True while Load fills and preselects the combo boxes, so the SelectedIndexChanged
    ''' handler does nothing until Load ends.
    ''' </summary>
    Private mInitialize As Boolean = True
    Private mSettingsManager As SettingsManager
    '=======================================================================================================
    ' Klasse initialisieren.
    '=======================================================================================================
    Public Sub New(ByRef uSettingsManager As SettingsManager)
        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()
        mSettingsManager = uSettingsManager
    End Sub

    '=======================================================================================================
    ' Events in Formular behandeln
    '=======================================================================================================

    '-------------------------------------------------------------------------------------------------------
    ' Formular initialisieren
    '-------------------------------------------------------------------------------------------------------
    Public Sub FormSettingsDeltaUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '=======================================================================================================
        ' Data Binding
        '=======================================================================================================
        ' Update type combobox fuellen
        ' Keys are the stored update types ("daily", "weekly" and the empty key for none); values
        ' are the display texts.
        mUpdateTypes = CType(mApplicationSettings.getUpdateTypes(), Dictionary(Of String, String))
        Me.cbUpdateType.DataSource = New System.Windows.Forms.BindingSource(mUpdateTypes, Nothing)
        Me.cbUpdateType.DisplayMember = "Value"
        Me.cbUpdateType.ValueMember = "Key"
        '=======================================================================================================
        ' Übersetzung und statische Daten
        '=======================================================================================================

        ' Form title
        Me.Text = My.Resources.BradalinResource.form_updateType_title

        ' Update weekday combobox fuellen
        Dim i As Integer
        For i = 0 To 6
            ' Entries run Monday to Sunday, so list index i stands for stored weekday i + 1
            ' (Monday is index 0 and is saved as "1").
            Me.cbUpdateWeekday.Items.Add(New WeekdayItem(i + 1, WeekdayName(i + 1, False, FirstDayOfWeek.Monday)))
        Next
        '=======================================================================================================
        ' DateTime-Picker festlegen
        '=======================================================================================================
        With Me.dtUpdateTime
            ' Only the time of day is used, so spin buttons replace the calendar drop-down.
            .ShowUpDown = True
        End With

        '=======================================================================================================
        ' Werte setzen
        '=======================================================================================================
        ' Update type
        Dim updateType As String = mSettingsManager.getSettings().clientSettings.updateType.ToLower()
        ' The stored type is lowercased to match the dictionary keys. When it is empty, the combo
        ' box keeps its default selection.
        If updateType = "" Then
        Else
            Me.cbUpdateType.SelectedValue = updateType
            If Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEDAILY Or Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEWEEKLY Then
                ' Update time
                Dim dtText As String = mSettingsManager.getSettings().clientSettings.updateTime.Trim()
                If dtText = "" Then
                Else
                    ' The stored time is "HH:mm". A fixed date is added only so ParseExact gets a
                    ' full date; the date is dropped on save. For example "07:30" becomes
                    ' 2011-01-01 07:30.
                    dtText = "2011-01-01 " & dtText
                    Dim dt As DateTime
                    Try
                        dt = DateTime.ParseExact(dtText, "yyyy-MM-dd HH:mm", Nothing)
                    Catch ex As Exception
                        ' A stored time that cannot be parsed falls back to 09:00.
                        dtText = "2011-01-01 09:00"
                        dt = DateTime.ParseExact(dtText, "yyyy-MM-dd HH:mm", Nothing)
                    End Try
                    Me.dtUpdateTime.Value = dt
                End If
            End If
        End If
        ' Runs after the time is set. It selects the stored weekday and enables the time and
        ' weekday controls for the chosen type.
        handleUpdateTypeSelect()
        ' From here on, each change of the update type runs handleUpdateTypeSelect again.
        mInitialize = False
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub handleUpdateTypeSelect()
        ' update weekday: the stored one is selected only while Load runs, so a weekday the user
        ' picked stays when the update type changes afterwards.
        If Not mInitialize OrElse mSettingsManager.getSettings().clientSettings.updateWeekday Is Nothing OrElse mSettingsManager.getSettings().clientSettings.updateWeekday.Trim.Equals("") Then
        Else
            Dim day As Integer
            ' Stored weekday 1 is Monday and 7 is Sunday. Values outside that range leave the
            ' weekday selection unchanged.
            day = Integer.Parse(mSettingsManager.getSettings().clientSettings.updateWeekday.Trim())
            ' Prüfen, ob wert zwischen 1 und 7 liegt
            If day > 0 And day < 8 Then
                Me.cbUpdateWeekday.SelectedIndex = day - 1
            End If
        End If
        '=======================================================================================================
        ' Zugänglichkeit aktualisieren
        '=======================================================================================================
        If Me.cbUpdateType IsNot Nothing And Not Me.cbUpdateType.SelectedItem.Key = "" Then
            ' If update type is daily or weekly, then the time is importent.
            If Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEDAILY Or Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEWEEKLY Then
                ' Daily and weekly need a time; only weekly also needs a weekday. When the key is
                ' empty, the enabled states are left as they are.
                Me.dtUpdateTime.Enabled = True
                Me.labelUpdateTime.Enabled = True
                ' only if type is weekly, a weekday is importent
                If Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEWEEKLY Then
                    Me.cbUpdateWeekday.Enabled = True
                    Me.labelUpdateWeekday.Enabled = True
                Else
                    Me.cbUpdateWeekday.Enabled = False
                    Me.labelUpdateWeekday.Enabled = False
                End If
            Else
                Me.dtUpdateTime.Enabled = False
                Me.labelUpdateTime.Enabled = False
                Me.cbUpdateWeekday.Enabled = False
                Me.labelUpdateWeekday.Enabled = False
            End If
        End If

    End Sub

    '-------------------------------------------------------------------------------------------------------
    ' Änderung des Update Types behandeln
    '-------------------------------------------------------------------------------------------------------
    Private Sub cbUpdateType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cbUpdateType.SelectedIndexChanged
        ' Events raised while Load binds and preselects are ignored.
        If mInitialize Then Return
        handleUpdateTypeSelect()
    End Sub

    '-------------------------------------------------------------------------------------------------------
    ' Cancel Button behandeln
    '-------------------------------------------------------------------------------------------------------
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.closeWindow()
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------
    ' Fenster schließen
    '------------------------------------------------------------------
    Private Sub closeWindow()
        Me.Dispose()
        Me.Close()
    End Sub

    '-------------------------------------------------------------------------------------------------------
    ' OK Button behandeln
    '-------------------------------------------------------------------------------------------------------
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' UpdateType
        mSettingsManager.setUpdateType(CStr(Me.cbUpdateType.SelectedItem.key))
        ' if update type is "" then none is selected and so there is no setting in the ini file necessary
        If Not Me.cbUpdateType Is Nothing And Not Me.cbUpdateType.SelectedItem.Key = "" Then
            ' If update type is daily or weekly, then the time is importent.
            If Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEDAILY Or Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEWEEKLY Then
                ' UpdateTime
                mSettingsManager.setUpdateTime(Me.dtUpdateTime.Value.ToString("HH:mm"))
                ' only if type is weekly, a weekday is importent
                If Me.cbUpdateType.SelectedItem.Key = utility.ApplicationSettings.UPDATETYPEWEEKLY Then
                    ' Update weekday; with none picked Monday ("1") is stored, as the scheduler
                    ' reads a missing one.
                    mSettingsManager.setUpdateWeekday(CStr(Math.Max(Me.cbUpdateWeekday.SelectedIndex, 0) + 1))
                End If
            End If
        End If

        ' Fenster schließen
        Me.closeWindow()
    End Sub


    ''' <summary>
    ''' Item type for the weekday combo box. The saved weekday comes from the list index, not from
    ''' _day.
    ''' </summary>
    Private Class WeekdayItem
        Private _day As Integer
        Private _text As String
        Public Sub New(ByVal uDay As Integer, ByVal uText As String)
            _day = uDay
            _text = uText
        End Sub
        Public Overrides Function ToString() As String
            ' The combo box shows this text as the item's label.
            Return _text
        End Function
    End Class


End Class
