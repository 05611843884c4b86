' Lets the user reorder data languages in a list box and saves that order. The constructor stores
' the settings manager and client database in shared fields, so every instance uses whatever the
' most recent constructor received. The up and down buttons move the selected item one place. OK
' turns the items into strings, stores them through the settings manager, then hands the
' configuration's language priority to the database before closing.
Imports dorsario.Database
Imports dorsario.Entities

Friend Class FormDataLanguagePriority
    Private Shared mSettingsManager As SettingsManager
    Private Shared mClientDatabase As ClientDatabase

    Public Sub New(ByRef uSettingsManager As SettingsManager, ByRef uClientDatabase As ClientDatabase)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        mSettingsManager = uSettingsManager
        mClientDatabase = uClientDatabase
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim tList As New List(Of String)
        ' With no stored order yet, the items are read as dataLanguage values; otherwise they are
        ' read as strings.
        If mSettingsManager.getLanguageOrderFromSettings() Is Nothing Then
            For Each pItem As dataLanguage In lbDataPriority.Items
                tList.Add(pItem.ToString())
            Next
        Else
            For Each pItem As String In lbDataPriority.Items
                tList.Add(pItem.ToString())
            Next
        End If
        mSettingsManager.setLangOrder(tList)
        mClientDatabase.changeLanguageOrder(mSettingsManager.getUserConfiguration().dataLanguagePriority)
        Me.Close()
    End Sub

    Private Sub MoveItemUp(sender As Object, e As EventArgs) Handles btnUp.Click
        If Me.lbDataPriority.SelectedIndex > 0 Then
            Dim lTargetIndex As Integer = Me.lbDataPriority.SelectedIndex - 1
            ' Selected at 2 gives target 1. Inserting there pushes the original to 3, which
            ' RemoveAt deletes.
            Me.lbDataPriority.Items.Insert(lTargetIndex, Me.lbDataPriority.SelectedItem)
            Me.lbDataPriority.Items.RemoveAt(lTargetIndex + 2)
            Me.lbDataPriority.SelectedIndex = lTargetIndex
        End If
    End Sub

    Private Sub MoveItemDown(sender As Object, e As EventArgs) Handles btnDown.Click
        If Me.lbDataPriority.SelectedIndex >= 0 Then
            If Me.lbDataPriority.SelectedIndex < Me.lbDataPriority.Items.Count - 1 Then
                ' Selected at 1 inserts a copy at 3, after the next item. Removing the original at
                ' 1 shifts the copy to 2.
                Dim lInsertIndex As Integer = Me.lbDataPriority.SelectedIndex + 2
                Me.lbDataPriority.Items.Insert(lInsertIndex, Me.lbDataPriority.SelectedItem)
                Me.lbDataPriority.Items.RemoveAt(Me.lbDataPriority.SelectedIndex)
                Me.lbDataPriority.SelectedIndex = lInsertIndex - 1
            End If
        End If
    End Sub
End Class
