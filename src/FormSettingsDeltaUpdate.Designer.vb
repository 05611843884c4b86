<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSettingsDeltaUpdate
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSettingsDeltaUpdate))
        Me.cbUpdateType = New System.Windows.Forms.ComboBox()
        Me.labelUpdateType = New System.Windows.Forms.Label()
        Me.dtUpdateTime = New System.Windows.Forms.DateTimePicker()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.cbUpdateWeekday = New System.Windows.Forms.ComboBox()
        Me.labelUpdateWeekday = New System.Windows.Forms.Label()
        Me.labelUpdateTime = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cbUpdateType
        '
        resources.ApplyResources(Me.cbUpdateType, "cbUpdateType")
        Me.cbUpdateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUpdateType.FormattingEnabled = True
        Me.cbUpdateType.Name = "cbUpdateType"
        '
        'labelUpdateType
        '
        resources.ApplyResources(Me.labelUpdateType, "labelUpdateType")
        Me.labelUpdateType.ImageKey = My.Resources.BradalinResource.form_updateType_label_updateType
        Me.labelUpdateType.Name = "labelUpdateType"
        '
        'dtUpdateTime
        '
        resources.ApplyResources(Me.dtUpdateTime, "dtUpdateTime")
        Me.dtUpdateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtUpdateTime.Name = "dtUpdateTime"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'cbUpdateWeekday
        '
        resources.ApplyResources(Me.cbUpdateWeekday, "cbUpdateWeekday")
        Me.cbUpdateWeekday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUpdateWeekday.FormattingEnabled = True
        Me.cbUpdateWeekday.Name = "cbUpdateWeekday"
        '
        'labelUpdateWeekday
        '
        resources.ApplyResources(Me.labelUpdateWeekday, "labelUpdateWeekday")
        Me.labelUpdateWeekday.Name = "labelUpdateWeekday"
        '
        'labelUpdateTime
        '
        resources.ApplyResources(Me.labelUpdateTime, "labelUpdateTime")
        Me.labelUpdateTime.Name = "labelUpdateTime"
        '
        'FormSettingsDeltaUpdate
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.labelUpdateTime)
        Me.Controls.Add(Me.labelUpdateWeekday)
        Me.Controls.Add(Me.cbUpdateWeekday)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.dtUpdateTime)
        Me.Controls.Add(Me.labelUpdateType)
        Me.Controls.Add(Me.cbUpdateType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSettingsDeltaUpdate"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbUpdateType As System.Windows.Forms.ComboBox
    Friend WithEvents labelUpdateType As System.Windows.Forms.Label
    Friend WithEvents dtUpdateTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents cbUpdateWeekday As System.Windows.Forms.ComboBox
    Friend WithEvents labelUpdateWeekday As System.Windows.Forms.Label
    Friend WithEvents labelUpdateTime As System.Windows.Forms.Label
End Class
