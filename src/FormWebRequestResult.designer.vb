<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWebRequestResult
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWebRequestResult))
        Me.labelStatusDetails = New System.Windows.Forms.Label()
        Me.labelStatusCode = New System.Windows.Forms.Label()
        Me.labelStatusText = New System.Windows.Forms.Label()
        Me.labelStatusDescription = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.message = New System.Windows.Forms.TextBox()
        Me.severityText = New System.Windows.Forms.TextBox()
        Me.messageCode = New System.Windows.Forms.TextBox()
        Me.StatusDetailList = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'labelStatusDetails
        '
        resources.ApplyResources(Me.labelStatusDetails, "labelStatusDetails")
        Me.labelStatusDetails.Name = "labelStatusDetails"
        '
        'labelStatusCode
        '
        resources.ApplyResources(Me.labelStatusCode, "labelStatusCode")
        Me.labelStatusCode.Name = "labelStatusCode"
        '
        'labelStatusText
        '
        resources.ApplyResources(Me.labelStatusText, "labelStatusText")
        Me.labelStatusText.Name = "labelStatusText"
        '
        'labelStatusDescription
        '
        resources.ApplyResources(Me.labelStatusDescription, "labelStatusDescription")
        Me.labelStatusDescription.Name = "labelStatusDescription"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'message
        '
        resources.ApplyResources(Me.message, "message")
        Me.message.Name = "message"
        '
        'severityText
        '
        resources.ApplyResources(Me.severityText, "severityText")
        Me.severityText.Name = "severityText"
        '
        'messageCode
        '
        resources.ApplyResources(Me.messageCode, "messageCode")
        Me.messageCode.Name = "messageCode"
        '
        'StatusDetailList
        '
        resources.ApplyResources(Me.StatusDetailList, "StatusDetailList")
        Me.StatusDetailList.FormattingEnabled = True
        Me.StatusDetailList.Name = "StatusDetailList"
        '
        'FormWebRequestResult
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btOK
        Me.Controls.Add(Me.StatusDetailList)
        Me.Controls.Add(Me.messageCode)
        Me.Controls.Add(Me.severityText)
        Me.Controls.Add(Me.message)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.labelStatusDetails)
        Me.Controls.Add(Me.labelStatusDescription)
        Me.Controls.Add(Me.labelStatusText)
        Me.Controls.Add(Me.labelStatusCode)
        Me.Name = "FormWebRequestResult"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelStatusDetails As System.Windows.Forms.Label
    Friend WithEvents labelStatusCode As System.Windows.Forms.Label
    Friend WithEvents labelStatusText As System.Windows.Forms.Label
    Friend WithEvents labelStatusDescription As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents message As System.Windows.Forms.TextBox
    Friend WithEvents severityText As System.Windows.Forms.TextBox
    Friend WithEvents messageCode As System.Windows.Forms.TextBox
    Friend WithEvents StatusDetailList As System.Windows.Forms.ListBox
End Class
