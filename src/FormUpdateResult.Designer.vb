<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUpdateResult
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUpdateResult))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.updateFailedText = New System.Windows.Forms.Label()
        Me.updateResultGrid = New System.Windows.Forms.DataGridView()
        Me.Datentyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.available = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.skipped = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.failed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.downloaded = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.updateResultGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'updateFailedText
        '
        resources.ApplyResources(Me.updateFailedText, "updateFailedText")
        Me.updateFailedText.ForeColor = System.Drawing.Color.Red
        Me.updateFailedText.Name = "updateFailedText"
        '
        'updateResultGrid
        '
        Me.updateResultGrid.AllowUserToAddRows = False
        Me.updateResultGrid.AllowUserToDeleteRows = False
        Me.updateResultGrid.AllowUserToOrderColumns = True
        resources.ApplyResources(Me.updateResultGrid, "updateResultGrid")
        Me.updateResultGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.updateResultGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.updateResultGrid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.updateResultGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.updateResultGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.updateResultGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Datentyp, Me.available, Me.skipped, Me.failed, Me.downloaded})
        Me.updateResultGrid.Name = "updateResultGrid"
        Me.updateResultGrid.ReadOnly = True
        Me.updateResultGrid.RowHeadersVisible = False
        '
        'Datentyp
        '
        Me.Datentyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.Datentyp, "Datentyp")
        Me.Datentyp.Name = "Datentyp"
        Me.Datentyp.ReadOnly = True
        '
        'available
        '
        Me.available.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.available, "available")
        Me.available.Name = "available"
        Me.available.ReadOnly = True
        '
        'skipped
        '
        Me.skipped.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.skipped, "skipped")
        Me.skipped.Name = "skipped"
        Me.skipped.ReadOnly = True
        '
        'failed
        '
        Me.failed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.failed, "failed")
        Me.failed.Name = "failed"
        Me.failed.ReadOnly = True
        '
        'downloaded
        '
        Me.downloaded.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.downloaded, "downloaded")
        Me.downloaded.Name = "downloaded"
        Me.downloaded.ReadOnly = True
        '
        'FormUpdateResult
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.updateFailedText)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.updateResultGrid)
        Me.Name = "FormUpdateResult"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.TopMost = True
        CType(Me.updateResultGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents updateFailedText As System.Windows.Forms.Label
    Friend WithEvents updateResultGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Datentyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents available As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents skipped As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents failed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents downloaded As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
